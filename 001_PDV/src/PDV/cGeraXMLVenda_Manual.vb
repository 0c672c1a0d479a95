' Builds a CFe sale XML for the grid rows selected in Caixa and returns it as one compact string.
' OrganizandoPedidos collects the order codes and calls Gerando_XML_VendaManual. That method
' recreates SAT\xmlTempVenda.xml and calls IDE, EMITENTE, DESTINATARIO, PRODUTOSeIMPOSTOS, TOTAIS
' and PAGAMENTO in the order their elements must appear. All of them append lines through the
' shared objLogFile writer and XML variable, so they may only run while that writer is open. Order
' also matters for state: PRODUTOSeIMPOSTOS accumulates TotalDesc and TotalImposto, which TOTAIS
' writes and then zeroes, and PAGAMENTO writes and then zeroes the payment amounts.
Namespace Pdv
Public Class cGeraXMLVenda_Manual
    ''' <summary>
    ''' Holds the codes taken from column 0 of the selected rows. PRODUTOSeIMPOSTOS and PAGAMENTO
    ''' both loop over it in the same order.
    ''' </summary>
    Public ListaPedidos As New List(Of String)
    ''' <summary>
    ''' Sum of the desconto of every item whose product description trims to "DESCONTO". Such items
    ''' are written as no &lt;det&gt;, only as this subtotal discount in TOTAIS.
    ''' </summary>
    Public TotalDesc As Decimal
    ''' <summary>
    ''' Running sum of each item's TributoST percentage of qte times valor. It is rounded to two
    ''' places after every addition and zeroed by TOTAIS.
    ''' </summary>
    Public TotalImposto As Decimal
    ''' <summary>
    ''' PAGAMENTO calls this once per order before it reads Dinheiro_SAT, CartaoCredito_SAT,
    ''' Cheque_SAT and Outros_SAT.
    ''' </summary>
    Private BuscaFormasPagtoTotais As New cTotais_e_FormasPagto
    Public Sub OrganizandoPedidos()
        ' Clearing first keeps codes from an earlier run out of this receipt.
        ListaPedidos.Clear()
        ' Only selected rows are read. With no selection the loop does nothing and the XML is
        ' still generated, with no <det> items.
        For Each Linha As DataGridViewRow In Caixa.DataGridView1.SelectedRows
            ' Only a row whose Status (column 6) holds "1" counts as invoiced. One such row failing
            ' aborts the whole selection, so a receipt never covers only part of it.
            If Caixa.DataGridView1.Rows(Linha.Index).Cells(6).Value <> "1" Then
                MsgBox("Não é Possível Emitir Cupom Fiscal Para Pedidos Não Faturados!", vbCritical, "Atenção!")
                ListaPedidos.Clear()
                Exit Sub
            End If
            ListaPedidos.Add(Caixa.DataGridView1.Rows(Linha.Index).Cells(0).Value)
        Next
        ' Reached only when every selected row passed the status check. The returned string is
        ' discarded here, but it is also stored in xmlVENDA.
        Gerando_XML_VendaManual()
    End Sub
    ''' <summary>
    ''' Returns xmlVENDA. The file is only scratch space, rewritten from scratch on every call.
    ''' </summary>
    Public Function Gerando_XML_VendaManual()
        ' CreateDirectory does nothing when the folder exists. Creating it first keeps File.Delete
        ' from failing on a missing directory, and File.Delete does not throw when only the file
        ' is absent.
        IO.Directory.CreateDirectory(PastaSistema & "SAT")
        System.IO.File.Delete(PastaSistema & "SAT\xmlTempVenda.xml")
        ' The writer goes into the shared objLogFile that every section method writes through.
        ' Until the Finally closes it, the file stays open.
        objLogFile = System.IO.File.CreateText(PastaSistema & "SAT\xmlTempVenda.xml")
        Try
        XML = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & "?>"
        objLogFile.WriteLine(XML)
        XML = "<CFe>"
        objLogFile.WriteLine(XML)
        ' Only a trimmed value of exactly "0.07" selects version 0.07. Any other value, including
        ' an empty one, writes 0.06.
        If Trim(Fu_le_Meuini("SAT", "Versao", 10)) = "0.07" Then
            XML = "<infCFe versaoDadosEnt=" & Chr(34) & "0.07" & Chr(34) & ">"
        Else
            XML = "<infCFe versaoDadosEnt=" & Chr(34) & "0.06" & Chr(34) & ">"
        End If
        objLogFile.WriteLine(XML)
        ' The calls must keep this order because the elements are streamed in document order and
        ' later sections read totals left by earlier ones.
        IDE()
        EMITENTE()
        DESTINATARIO()
        PRODUTOSeIMPOSTOS()
        TOTAIS()
        PAGAMENTO()
        XML = "</infCFe>"
        objLogFile.WriteLine(XML)
        XML = "</CFe>"
        objLogFile.WriteLine(XML)
        objLogFile.Flush()
        objLogFile.Close()
        Finally
            ' Closes the writer even when a section throws. The exception still propagates, so the
            ' Load below is skipped.
            objLogFile.Close()
        End Try
        XML = ""
        ' Reloading drops the line breaks between elements and returns one compact string. It
        ' throws if any section wrote malformed XML, such as an unescaped &.
        Dim novoxml As Xml.XmlDocument = New Xml.XmlDocument
        ' && lê o arquivo para uma string
        novoxml.Load(PastaSistema & "SAT\xmlTempVenda.xml")
        ' && monta string
        Dim strXml2 As String = novoxml.InnerXml
        ' xmlVENDA is shared outside this class, so the result remains available after the
        ' function returns.
        xmlVENDA = strXml2
        Return xmlVENDA
    End Function
    Public Sub IDE()
        XML = "<ide>"
        objLogFile.WriteLine(XML)
        ' The <ide> CNPJ is a fixed literal, unlike the emitter CNPJ, which EMITENTE reads from
        ' configuration.
        XML = "<CNPJ>11222333000181</CNPJ>"
        objLogFile.WriteLine(XML)
        XML = "<signAC>" & Fu_le_Meuini("SAT", "SignAC", 344) & "</signAC>"
        objLogFile.WriteLine(XML)
        ' Format(10D, "#000") pads to three digits and gives "010". The leading space is dropped
        ' when the document is reloaded.
        XML = " <numeroCaixa>" & Format(10D, "#000") & "</numeroCaixa>"
        objLogFile.WriteLine(XML)
        XML = "</ide>"
        objLogFile.WriteLine(XML)
    End Sub
    Public Sub EMITENTE()
        ' The values are written unescaped, exactly as read from the SAT section.
        Dim cnpj As String = Fu_le_Meuini("SAT", "CNPJ", 15)
        Dim IE As String = Fu_le_Meuini("SAT", "InscricaoEstadual", 20)
        Dim IM As String = Fu_le_Meuini("SAT", "InscricaoMunicipal", 20)
        XML = "<emit>"
        objLogFile.WriteLine(XML)
        XML = "<CNPJ>" & cnpj & "</CNPJ>"
        objLogFile.WriteLine(XML)
        XML = "<IE>" & IE & "</IE>"
        objLogFile.WriteLine(XML)
        XML = "<IM>" & IM & "</IM>"
        objLogFile.WriteLine(XML)
        XML = "<indRatISSQN>N</indRatISSQN>"
        objLogFile.WriteLine(XML)
        XML = "</emit>"
        objLogFile.WriteLine(XML)
    End Sub
    Public Sub DESTINATARIO()
        XML = "<dest>"
        objLogFile.WriteLine(XML)
        ' An empty ImpCpfCnpj writes an empty <dest></dest> element.
        If ImpCpfCnpj <> "" Then

            ' The stripped value replaces ImpCpfCnpj itself. Hyphens, dots and slashes are removed.
            ImpCpfCnpj = Replace(ImpCpfCnpj, "-", "").Replace(".", "").Replace("/", "")
            ' 11 digits are written as CPF and 14 as CNPJ. Any other length leaves <dest> empty.
            If Len(ImpCpfCnpj) = 11 Then
                XML = "<CPF>" & ImpCpfCnpj & "</CPF>"
                objLogFile.WriteLine(XML)
            ElseIf Len(ImpCpfCnpj) = 14 Then
                XML = "<CNPJ>" & ImpCpfCnpj & "</CNPJ>"
                objLogFile.WriteLine(XML)
            End If
        End If
        XML = "</dest>"
        objLogFile.WriteLine(XML)
    End Sub
    ''' <summary>
    ''' numItem resets once per receipt and not per order, so two orders with 2 and 3 items give
    ''' nItem 1 to 5.
    ''' </summary>
    Public Sub PRODUTOSeIMPOSTOS()
        numItem = 0
        For c As Integer = 0 To ListaPedidos.Count - 1
            ' The inner loop reads ListaItensDoPedido after this query call for each order code.
            BLLPedidoItens.ConsultarPedidoItens(ListaPedidos(c))
            For i As Integer = 0 To ListaItensDoPedido.Count - 1
                Dim codigoProduto As String = ListaItensDoPedido(i).produto
                ModelProdutos = BLLProdutos.ConsultarProdutos(codigoProduto)
                If Trim(ModelProdutos.Descricao) = "DESCONTO" Then
                    TotalDesc += ListaItensDoPedido(i).desconto
                Else
                    MontandoxmlProdutos(ModelProdutos, ListaItensDoPedido(i))
                End If

            Next
        Next
        ' Cleared once, after every order has been processed.
        ListaItensDoPedido.Clear()
    End Sub
    Private Sub MontandoxmlProdutos(Produtos As Model_Produtos, PedidoItens As Model_PedidoItens)
        numItem += 1
        ' Each call takes the next item number. The attribute uses single quotes, which XML
        ' accepts.
        XML = "<det nItem='" & Trim(numItem) & "'>"
        objLogFile.WriteLine(XML)
        XML = "<prod>"
        objLogFile.WriteLine(XML)
        XML = "<cProd>" & Produtos.Codigo & "</cProd>"
        objLogFile.WriteLine(XML)
        ' Only the description is escaped, so a & or < in it cannot break the Load in
        ' Gerando_XML_VendaManual.
        XML = "<xProd>" & System.Security.SecurityElement.Escape(Produtos.Descricao) & "</xProd>"
        objLogFile.WriteLine(XML)
        XML = "<NCM>" & Produtos.NCM & "</NCM>"
        objLogFile.WriteLine(XML)
        XML = "<CFOP>" & Produtos.cfop & "</CFOP>"
        objLogFile.WriteLine(XML)
        XML = "<uCom>" & Trim(Produtos.Unidade) & "</uCom>"
        objLogFile.WriteLine(XML)
        ' The pattern keeps four decimals, so a qte of 2 becomes "2.0000". Replacing a comma with
        ' a dot keeps the output independent of the decimal separator of the culture.
        XML = "<qCom>" & Replace(Format(PedidoItens.qte, "0.###0"), ",", ".") & "</qCom>"
        objLogFile.WriteLine(XML)
        ' Three decimals: a valor of 12.5 becomes "12.500".
        XML = "<vUnCom>" & Replace(Format(PedidoItens.valor, "##0.##0"), ",", ".") & "</vUnCom>"
        objLogFile.WriteLine(XML)
        XML = "<indRegra>A</indRegra>"
        objLogFile.WriteLine(XML)
        ' <vDesc> is written only for a nonzero item discount.
        If Not PedidoItens.desconto = 0 Then
            XML = "<vDesc>" & Replace(Format(PedidoItens.desconto, "##0.00"), ",", ".") & "</vDesc>"
            objLogFile.WriteLine(XML)
        End If
        XML = "</prod>"
        objLogFile.WriteLine(XML)
        XML = "<imposto>"
        objLogFile.WriteLine(XML)
        XML = "<ICMS>"
        objLogFile.WriteLine(XML)
        ' A three-character code is read as an origin digit plus a two-digit CST: "000" gives Orig
        ' 0 and CST 00, which is ICMS00. Any other length is read as an origin digit plus a
        ' three-digit CSOSN: "0102" gives ICMSSN102. Codes outside these lists leave <ICMS> empty.
        If Len(Produtos.SitTributária) = 3 Then
            If Mid(Produtos.SitTributária, 2, 2) = "00" Or Mid(Produtos.SitTributária, 2, 2) = "20" Or Mid(Produtos.SitTributária, 2, 2) = "90" Then
                XML = "<ICMS00>"
                objLogFile.WriteLine(XML)
                XML = "<Orig>" & Mid(Produtos.SitTributária, 1, 1) & "</Orig>"
                objLogFile.WriteLine(XML)
                XML = "<CST>" & Mid(Produtos.SitTributária, 2, 2) & "</CST>"
                objLogFile.WriteLine(XML)
                XML = "<pICMS>1.00</pICMS>"
                objLogFile.WriteLine(XML)
                XML = "</ICMS00>"
                objLogFile.WriteLine(XML)
            End If
            If Mid(Produtos.SitTributária, 2, 2) = "40" Or Mid(Produtos.SitTributária, 2, 2) = "41" Or Mid(Produtos.SitTributária, 2, 2) = "50" Or Mid(Produtos.SitTributária, 2, 2) = "60" Then
                XML = "<ICMS40>"
                objLogFile.WriteLine(XML)
                XML = "<Orig>" & Mid(Produtos.SitTributária, 1, 1) & "</Orig>"
                objLogFile.WriteLine(XML)
                XML = "<CST>" & Mid(Produtos.SitTributária, 2, 2) & "</CST>"
                objLogFile.WriteLine(XML)
                XML = "</ICMS40>"
                objLogFile.WriteLine(XML)
            End If
        Else
            If Mid(Produtos.SitTributária, 2, 3) = "102" Or Mid(Produtos.SitTributária, 2, 3) = "300" Or Mid(Produtos.SitTributária, 2, 3) = "500" Then
                XML = "<ICMSSN102>"
                objLogFile.WriteLine(XML)
                XML = "<Orig>" & Mid(Produtos.SitTributária, 1, 1) & "</Orig>"
                objLogFile.WriteLine(XML)
                XML = "<CSOSN>" & Mid(Produtos.SitTributária, 2, 3) & "</CSOSN>"
                objLogFile.WriteLine(XML)
                XML = "</ICMSSN102>"
                objLogFile.WriteLine(XML)
            End If
            If Mid(Produtos.SitTributária, 2, 3) = "900" Then
                XML = "<ICMSSN900>"
                objLogFile.WriteLine(XML)
                XML = "<Orig>" & Mid(Produtos.SitTributária, 1, 1) & "</Orig>"
                objLogFile.WriteLine(XML)
                XML = "<CSOSN>" & Mid(Produtos.SitTributária, 2, 3) & "</CSOSN>"
                objLogFile.WriteLine(XML)
                XML = "<pICMS>0</pICMS>"
                objLogFile.WriteLine(XML)
                XML = "</ICMSSN900>"
                objLogFile.WriteLine(XML)
            End If
        End If
        XML = "</ICMS>"
        objLogFile.WriteLine(XML)
        XML = "<PIS>"
        objLogFile.WriteLine(XML)
        Dim Pis As String
        ' The configured rate has its dot turned into a comma for CDec and is formatted to four
        ' decimals. The comma is then turned back into a dot, so "1.65" is written as "1.6500". An
        ' empty setting gives "0.0000".
        If Not Fu_le_Meuini("Geral", "Pis", 6) = "" Then
            Pis = Replace(Fu_le_Meuini("Geral", "Pis", 6), ".", ",")
            Pis = Format(CDec(Pis), "0.###0")
            Pis = Replace(Pis, ",", ".")
        Else
            Pis = "0.0000"
        End If
        ' For CST 01 and 02, vBC is the item's unit valor, not qte times valor.
        If Fu_le_Meuini("Geral", "CSTPis", 3) = "01" Then
            XML = "<PISAliq>"
            objLogFile.WriteLine(XML)
            XML = "<CST>" & Fu_le_Meuini("Geral", "CSTPis", 3) & "</CST>"
            objLogFile.WriteLine(XML)
            XML = "<vBC>" & Replace(Format(PedidoItens.valor, "###0.00"), ",", ".") & "</vBC>"
            objLogFile.WriteLine(XML)
            XML = "<pPIS>" & Pis & "</pPIS>"
            objLogFile.WriteLine(XML)
            XML = "</PISAliq>"
            objLogFile.WriteLine(XML)
        ElseIf Fu_le_Meuini("Geral", "CSTPis", 3) = "02" Then
            XML = "<PISAliq>"
            objLogFile.WriteLine(XML)
            XML = "<CST>" & Fu_le_Meuini("Geral", "CSTPis", 3) & "</CST>"
            objLogFile.WriteLine(XML)
            XML = "<vBC>" & Replace(Format(PedidoItens.valor, "###0.00"), ",", ".") & "</vBC>"
            objLogFile.WriteLine(XML)
            XML = "<pPIS>" & Pis & "</pPIS>"
            objLogFile.WriteLine(XML)
            XML = "</PISAliq>"
            objLogFile.WriteLine(XML)
        End If
        If Fu_le_Meuini("Geral", "CSTPis", 3) = "03" Then
            XML = "<PISQte>"
            objLogFile.WriteLine(XML)
            XML = "<CST>" & Fu_le_Meuini("Geral", "CSTPis", 3) & "</CST>"
            objLogFile.WriteLine(XML)
            XML = "<qBCProd>" & PedidoItens.qte & "</qBCProd>"
            objLogFile.WriteLine(XML)
            XML = "<vAliqProd>0</vAliqProd>"
            objLogFile.WriteLine(XML)
            XML = "</PISQte>"
            objLogFile.WriteLine(XML)
        End If
        If Fu_le_Meuini("Geral", "CSTPis", 3) = "04" Or Fu_le_Meuini("Geral", "CSTPis", 3) = "05" Or Fu_le_Meuini("Geral", "CSTPis", 3) = "06" Or Fu_le_Meuini("Geral", "CSTPis", 3) = "07" Or Fu_le_Meuini("Geral", "CSTPis", 3) = "08" Or Fu_le_Meuini("Geral", "CSTPis", 3) = "09" Then
            XML = "<PISNT>"
            objLogFile.WriteLine(XML)
            XML = "<CST>" & Fu_le_Meuini("Geral", "CSTPis", 3) & "</CST>"
            objLogFile.WriteLine(XML)
            XML = "</PISNT>"
            objLogFile.WriteLine(XML)
        End If
        If Fu_le_Meuini("Geral", "CSTPis", 3) = "49" Then
            XML = "<PISSN>"
            objLogFile.WriteLine(XML)
            XML = "<CST>" & Fu_le_Meuini("Geral", "CSTPis", 3) & "</CST>"
            objLogFile.WriteLine(XML)
            XML = "</PISSN>"
            objLogFile.WriteLine(XML)
        End If
        ' In VB a string compared with Nothing is compared with "", so an empty CSTPis setting
        ' also lands here and writes CST 99.
        If Fu_le_Meuini("Geral", "CSTPis", 3) = "99" Or Fu_le_Meuini("Geral", "CSTPis", 3) = Nothing Then
            XML = "<PISOutr>"
            objLogFile.WriteLine(XML)
            XML = "<CST>99</CST>"
            objLogFile.WriteLine(XML)
            XML = "<vBC>" & Replace(Format(PedidoItens.valor, "###0.00"), ",", ".") & "</vBC>"
            objLogFile.WriteLine(XML)
            XML = "<pPIS>" & Pis & "</pPIS>"
            objLogFile.WriteLine(XML)
            XML = "</PISOutr>"
            objLogFile.WriteLine(XML)
        End If
        XML = "</PIS>"
        objLogFile.WriteLine(XML)
        ' <PISST> is written for every item, whatever the CST, with the same base and rate as
        ' above.
        XML = "<PISST>"
        objLogFile.WriteLine(XML)
        XML = "<vBC>" & Replace(Format(PedidoItens.valor, "###0.00"), ",", ".") & "</vBC>"
        objLogFile.WriteLine(XML)
        XML = "<pPIS>" & Pis & "</pPIS>"
        objLogFile.WriteLine(XML)
        XML = "</PISST>"
        objLogFile.WriteLine(XML)
        XML = "<COFINS>"
        objLogFile.WriteLine(XML)
        Dim Cofins As String
        If Not Fu_le_Meuini("Geral", "Cofins", 6) = "" Then
            Cofins = Replace(Fu_le_Meuini("Geral", "Cofins", 6), ".", ",")
            Cofins = Format(CDec(Cofins), "0.###0")
            Cofins = Replace(Cofins, ",", ".")
        Else
            Cofins = "0.0000"
        End If
        ' Unlike PIS, CST 01 and 02 for COFINS share one branch.
        If Fu_le_Meuini("Geral", "CSTCofins", 3) = "01" Or Fu_le_Meuini("Geral", "CSTCofins", 3) = "02" Then
            XML = "<COFINSAliq>"
            objLogFile.WriteLine(XML)
            XML = "<CST>" & Fu_le_Meuini("Geral", "CSTCofins", 3) & "</CST>"
            objLogFile.WriteLine(XML)
            XML = "<vBC>" & Replace(Format(PedidoItens.valor, "###0.00"), ",", ".") & "</vBC>"
            objLogFile.WriteLine(XML)
            XML = "<pCOFINS>" & Cofins & "</pCOFINS>"
            objLogFile.WriteLine(XML)
            XML = "</COFINSAliq>"
            objLogFile.WriteLine(XML)
        End If
        If Fu_le_Meuini("Geral", "CSTCofins", 3) = "03" Then
            XML = "<COFINSQtde>"
            objLogFile.WriteLine(XML)
            XML = "<CST>" & Fu_le_Meuini("Geral", "CSTCofins", 3) & "</CST>"
            objLogFile.WriteLine(XML)
            XML = "<qBCProd>" & PedidoItens.qte & "</qBCProd>"
            objLogFile.WriteLine(XML)
            ' Unlike the PISQte branch, which writes 0, the COFINS quantity rate comes straight
            ' from the configured Cofins value, with a comma changed to a dot.
            XML = "<vAliqProd>" & Replace(Trim(Fu_le_Meuini("Geral", "Cofins", 6)), ",", ".") & "</vAliqProd>"
            objLogFile.WriteLine(XML)
            XML = "</COFINSQtde>"
            objLogFile.WriteLine(XML)
        End If
        If Fu_le_Meuini("Geral", "CSTCofins", 3) = "04" Or Fu_le_Meuini("Geral", "CSTCofins", 3) = "05" Or Fu_le_Meuini("Geral", "CSTCofins", 3) = "06" Or Fu_le_Meuini("Geral", "CSTCofins", 3) = "07" Or Fu_le_Meuini("Geral", "CSTCofins", 3) = "08" Or Fu_le_Meuini("Geral", "CSTCofins", 3) = "09" Then
            XML = "<COFINSNT>"
            objLogFile.WriteLine(XML)
            XML = "<CST>" & Fu_le_Meuini("Geral", "CSTCofins", 3) & "</CST>"
            objLogFile.WriteLine(XML)
            XML = "</COFINSNT>"
            objLogFile.WriteLine(XML)
        End If
        If Fu_le_Meuini("Geral", "CSTCofins", 3) = "49" Then
            XML = "<COFINSSN>"
            objLogFile.WriteLine(XML)
            XML = "<CST>" & Fu_le_Meuini("Geral", "CSTCofins", 3) & "</CST>"
            objLogFile.WriteLine(XML)
            XML = "</COFINSSN>"
            objLogFile.WriteLine(XML)
        End If
        ' As with PIS, an empty CSTCofins setting matches Nothing and writes CST 99.
        If Fu_le_Meuini("Geral", "CSTCofins", 3) = "99" Or Fu_le_Meuini("Geral", "CSTCofins", 3) = Nothing Then
            XML = "<COFINSOutr>"
            objLogFile.WriteLine(XML)
            XML = "<CST>99</CST>"
            objLogFile.WriteLine(XML)
            XML = "<vBC>" & Replace(Format(PedidoItens.valor, "###0.00"), ",", ".") & "</vBC>"
            objLogFile.WriteLine(XML)
            XML = "<pCOFINS>" & Cofins & "</pCOFINS>"
            objLogFile.WriteLine(XML)
            XML = "</COFINSOutr>"
            objLogFile.WriteLine(XML)
        End If
        XML = "</COFINS>"
        objLogFile.WriteLine(XML)
        ' <COFINSST> is always written, with the same base and rate as COFINS.
        XML = "<COFINSST>"
        objLogFile.WriteLine(XML)
        XML = "<vBC>" & Replace(Format(PedidoItens.valor, "###0.00"), ",", ".") & "</vBC>"
        objLogFile.WriteLine(XML)
        XML = "<pCOFINS>" & Cofins & "</pCOFINS>"
        objLogFile.WriteLine(XML)
        XML = "</COFINSST>"
        objLogFile.WriteLine(XML)
        XML = "</imposto>"
        objLogFile.WriteLine(XML)
        ' Val needs a dot as decimal separator, hence the Replace. A valor of 10 with Pis "1,65"
        ' adds 10 / 100 * 1.65 = 0.165.
        TotalPIS += PedidoItens.valor / 100 * Val(Replace(Trim(Fu_le_Meuini("Geral", "Pis", 6)), ",", "."))
        TotalCOFINS += PedidoItens.valor / 100 * Val(Replace(Trim(Fu_le_Meuini("Geral", "Cofins", 6)), ",", "."))
        ' A qte of 2, a valor of 10 and a TributoST of 5 add 5 * 20 / 100 = 1.00. Format returns a
        ' string that is converted back to Decimal on assignment.
        TotalImposto = Format(TotalImposto + (Produtos.TributoST * (PedidoItens.qte * PedidoItens.valor) / 100), "0.00")
        XML = "</det>"
        objLogFile.WriteLine(XML)
    End Sub
    Public Sub TOTAIS()
        XML = "<total>"
        objLogFile.WriteLine(XML)
        ' An empty format pattern gives the general form of the number, so a TotalDesc that
        ' formats as "0" writes no <DescAcrEntr> block.
        If Not Format(TotalDesc, "") = "0" Then
            XML = "<DescAcrEntr>"
            objLogFile.WriteLine(XML)
            XML = "<vDescSubtot>" & Replace(Format(TotalDesc, "##0.00"), ",", ".") & "</vDescSubtot>"
            objLogFile.WriteLine(XML)
            XML = "</DescAcrEntr>"
            objLogFile.WriteLine(XML)
        End If
        Dim ImpostoTOT As String
        ImpostoTOT = Replace(Format(TotalImposto, "0.00"), ",", ".")
        XML = "<vCFeLei12741>" & ImpostoTOT & "</vCFeLei12741>"
        objLogFile.WriteLine(XML)
        ' Both totals are zeroed so that the next receipt starts from zero. This is why TOTAIS
        ' must run after PRODUTOSeIMPOSTOS and only once per receipt.
        TotalImposto = 0
        TotalDesc = 0
        XML = "</total>"
        objLogFile.WriteLine(XML)
    End Sub
    Public Sub PAGAMENTO()
        XML = "<pgto>"
        objLogFile.WriteLine(XML)
        For l As Integer = 0 To ListaPedidos.Count - 1
            BuscaFormasPagtoTotais.Relaciona_FormasPagto_e_Valores(ListaPedidos(l))
        Next
        ' Each nonzero amount adds an <MP> with its cMP/vMP pair, in the order cash 01, credit card
        ' 03, cheque 02, others 99. Zero amounts are omitted.
        If Not Dinheiro_SAT = 0 Then
            ' "#00" pads the code to two digits: 1 becomes "01" and 99 stays "99".
            XML = "<MP><cMP>" & Format(1D, "#00") & "</cMP>"
            objLogFile.WriteLine(XML)
            XML = "<vMP>" & Replace(Format(Dinheiro_SAT, "###0.00"), ",", ".") & "</vMP></MP>"
            objLogFile.WriteLine(XML)
        End If
        If Not CartaoCredito_SAT = 0 Then
            XML = "<MP><cMP>" & Format(3D, "#00") & "</cMP>"
            objLogFile.WriteLine(XML)
            XML = "<vMP>" & Replace(Format(CartaoCredito_SAT, "###0.00"), ",", ".") & "</vMP></MP>"
            objLogFile.WriteLine(XML)
        End If
        If Not Cheque_SAT = 0 Then
            XML = "<MP><cMP>" & Format(2D, "#00") & "</cMP>"
            objLogFile.WriteLine(XML)
            XML = "<vMP>" & Replace(Format(Cheque_SAT, "###0.00"), ",", ".") & "</vMP></MP>"
            objLogFile.WriteLine(XML)
        End If
        If Not Outros_SAT = 0 Then
            XML = "<MP><cMP>" & Format(99D, "#00") & "</cMP>"
            objLogFile.WriteLine(XML)
            XML = "<vMP>" & Replace(Format(Outros_SAT, "###0.00"), ",", ".") & "</vMP></MP>"
            objLogFile.WriteLine(XML)
        End If
        XML = "</pgto>"
        objLogFile.WriteLine(XML)
        ' The amounts are zeroed after writing so that the next receipt does not reuse them.
        Dinheiro_SAT = 0
        CartaoCredito_SAT = 0
        Cheque_SAT = 0
        Outros_SAT = 0
    End Sub
End Class
End Namespace
