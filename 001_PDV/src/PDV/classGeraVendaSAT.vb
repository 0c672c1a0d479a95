' Builds a CF-e sale document for a SAT fiscal device from a stored order, sends it to the device
' and records the outcome. GerandoVendaSAT drives the flow. GeraXML writes the document tag by tag
' into a temporary file through the shared writer objLogFile and the shared XML string, then
' reloads the file and returns it as one string. After validation, EnviaXML sends it, splits the
' pipe-delimited reply into the shared PIPES array and records an approval or a rejection in
' PedidosSAT, and Trata_Retorno_da_Venda then shows the reply. The section writers share
' module-level state, such as NumPedido, PedidoTotais, the customer fields, the payment totals and
' TotalImposto, so they must run in the order GeraXML calls them.
Option Explicit On
Imports System.Xml
Imports System.Data.OleDb
Imports System.Text
Imports System.Runtime.InteropServices
Namespace Pdv
''' <summary>
''' Besides the module-level state, the instance fields below hold the per-sale apportionment state.
''' PRODUTOSeIMPOSTOS, TOTAIS and AlertaProdutos reset them after use, so one instance can generate
''' several sales in a row without one sale's values leaking into the next.
''' </summary>
Public Class classGeraVendaSAT
#Region "Atributos da Classe"
    ''' <summary>
    ''' GerandoVendaSAT reads the shared ErroXML and MsgErro flags right after calling
    ''' VerificaXML_Venda on this object, to decide whether the document may be sent.
    ''' </summary>
    Private TrataXML_Venda As New cTratamentoXML_Venda

    ''' <summary>
    ''' Set by RateioDesconto when an order line's product description starts with DESCONTO. rVDesc
    ''' then holds that line's desconto column, the amount to spread over the product lines as
    ''' vDesc.
    ''' </summary>
    Private rProdDesconto As Boolean = False
    Private rVDesc As Decimal = 0

    ''' <summary>
    ''' Set by RateioFrete when an order line is named exactly FRETE or POSTAGEM. rVFrete then holds
    ''' that line's value times quantity, the amount to spread over the product lines as vOutro.
    ''' </summary>
    Private rProdFrete As Boolean = False
    Private rVFrete As Decimal = 0

    ''' <summary>
    ''' Denominator of every proportional share. It is the sum of value times quantity of the
    ''' order's lines, except FRETE and POSTAGEM lines, and it is filled by RateioDesconto.
    ''' </summary>
    Private rVTotal As Decimal = 0
    Dim cont As Integer = 0

    ''' <summary>
    ''' Approximate tax total for the sale. tagImpostos adds one rounded amount per product, and
    ''' TOTAIS writes the total as vCFeLei12741 and then clears it.
    ''' </summary>
    Public TotalImposto As Decimal
    ''' <summary>
    ''' Running sums of the discount and freight shares already written, each share rounded to
    ''' cents. They let the last product absorb the rounding remainder, and they are reset at the
    ''' end of PRODUTOSeIMPOSTOS.
    ''' </summary>
    Private totalRateio As Decimal
    Private totalFRateio As Decimal
    ''' <summary>
    ''' Collects one warning line per product written without a commercial unit. AlertaProdutos
    ''' shows all of them together once the product loop ends, then clears the text.
    ''' </summary>
    Dim alertaUCom As String = String.Empty
#End Region
#Region "Sub GeraVendaSAT"
    ''' <summary>
    ''' Entry point for one sale. NumPedido is set first because every section writer, the approval
    ''' and rejection writers and the logs read that shared value. Any exception in the flow is
    ''' shown in a message box and not rethrown, so the caller gets no failure signal.
    ''' </summary>
    Public Sub GerandoVendaSAT(Num As String)
        Try
            NumPedido = Num


            'Inicia xml
            Dim XML_VENDA As String

            '----------------------------------------------------------------
            'MONTAGEM DO ARQUIVO - VAI PRA PASTA XML DA NFE'
            '----------------------------------------------------------------
            XML_VENDA = GeraXML()
            ' Validation sets the shared error flag. When it reports an error, the message goes to
            ' the explorer screen and nothing is sent to the device.
            TrataXML_Venda.VerificaXML_Venda(XML_VENDA)
            If ErroXML = False Then
                Call EnviaXML(XML_VENDA, NumPedido)
                ' Must follow EnviaXML, because it reads RetornoEx, which EnviaXML fills with the
                ' cleaned reply text.
                Call Trata_Retorno_da_Venda()
            Else
                MsgBox(MsgErro, MsgBoxStyle.Critical, "Verificar!")
                frmSATExplore.rtxtRetorno.Text = MsgErro
            End If

            'zerando as variritois dos pagamentos
            Dinheiro_SAT = 0
            ' These totals, together with Dinheiro_SAT on the line above, are cleared after every
            ' attempt, sent or not. PAGAMENTO adds to them with +=, so without this the next sale
            ' would include this sale's amounts.
            CartaoCredito_SAT = 0
            CartãoDébito_SAT = 0
            Cheque_SAT = 0
            Outros_SAT = 0
            Troco_SAT = 0

            'zerando erro e msg POIS JA TRATADO NA VALIDA XML
            ErroXML = False
            MsgErro = ""

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region
#Region "Montagem XML"

    ''' <summary>
    ''' Writes the whole document to PastaSistema\SAT\xmlTempVenda.xml and then parses it back with
    ''' XmlDocument. A malformed file therefore throws from Load, outside this method's Try, and
    ''' reaches the handler in GerandoVendaSAT. The returned InnerXml is a single string without the
    ''' line breaks of the file, and it is also kept in the shared xmlVENDA.
    ''' </summary>
    Public Function GeraXML() As String

        log(Now & " Gerando XML da VENDA ", App_Path() & "LOGPDV.dat")

        '################################################################
        'CODIGO NOVO GERADOR DE ARQUIVO PARA VALIDAnAO'
        '################################################################
        IO.Directory.CreateDirectory(PastaSistema & "SAT")
        ' The folder is created first so the path exists. File.Delete does not fail when the file
        ' is absent, so a first run works too.
        IO.File.Delete(PastaSistema & "SAT\xmlTempVenda.xml")
        ' objLogFile is the shared writer used by every section writer below. They may only run
        ' between this CreateText and the Close further down.
        objLogFile = IO.File.CreateText(PastaSistema & "SAT\xmlTempVenda.xml")


        'Cabecalho
        XML = "<?xml version=""1.0""?>"
        objLogFile.WriteLine(XML)

        XML = "<CFe>"
        objLogFile.WriteLine(XML)

        'Versão de Envio de Arquivo XML
        If Trim(Fu_le_Meuini("SAT", "Versao", 10)) = "0.07" Then
            XML = "<infCFe versaoDadosEnt=""0.07"">"
            objLogFile.WriteLine(XML)
        Else
            XML = "<infCFe versaoDadosEnt=""0.06"">"
            objLogFile.WriteLine(XML)
        End If


        ' The sections follow the element order of the infCFe group. An exception in one section
        ' skips the remaining sections, but the closing tags below are still written, so the file
        ' can still be loaded and validated.
        Try
            Call IDE()
            Call EMITENTE()
            Call DESTINATARIO()
            Call PRODUTOSeIMPOSTOS()
            Call TOTAIS()
            Call PAGAMENTO()
            Call INFORMACOES_ADICIONAIS()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        XML = "</infCFe>"
        objLogFile.WriteLine(XML)

        XML = "</CFe>"
        objLogFile.WriteLine(XML)

        ' Flush and Close must happen before Load, or the parser would read a partly written file.
        objLogFile.Flush()   ' Updates the buffer
        objLogFile.Close()  ' Closes the text
        XML = ""

        Dim Xdoc As New XmlDocument
        Xdoc.Load(PastaSistema & "SAT\xmlTempVenda.xml")
        xmlVENDA = Xdoc.InnerXml

        log(Now & " XML de Venda Gerado ", App_Path() & "LOGPDV.dat")

        Return xmlVENDA
    End Function
    'Identificação'
    Public Sub IDE()
        ' Identifies the software and the register. In Homologacao mode a fixed CNPJ and signature
        ' text are written. In Producao mode the signature is read from the SAT section of the
        ' ini. With any other mode value, only numeroCaixa goes inside ide.
        XML = "<ide>"
        objLogFile.WriteLine(XML)

        If modoSAT = "Homologacao" Then
            XML = "<CNPJ>" & "16716114000172" & "</CNPJ>"
            objLogFile.WriteLine(XML)

            XML = "<signAC>" & "SGR-SAT SISTEMA DE GESTAO E RETAGUARDA DO SAT" & "</signAC>"
            objLogFile.WriteLine(XML)
        ElseIf modoSAT = "Producao" Then

            XML = "<CNPJ>" & "00000000000000" & "</CNPJ>"
            objLogFile.WriteLine(XML)

            XML = "<signAC>" & Fu_le_Meuini("SAT", "SignAC", 350) & "</signAC>"
            objLogFile.WriteLine(XML)
        End If


        ' Format(1, "#000") gives "001", so the register number is constant.
        XML = " <numeroCaixa>" & Format(1, "#000") & "</numeroCaixa>"
        objLogFile.WriteLine(XML)

        XML = "</ide>"
        objLogFile.WriteLine(XML)
    End Sub
    ''' <summary>
    ''' Issuer data comes from fixed test values in Homologacao mode and from the SAT section of the
    ''' ini in Producao mode. With any other mode value, the three strings stay empty and empty CNPJ
    ''' and IE tags are written.
    ''' </summary>
    Public Sub EMITENTE()

        Dim cnpj As String = String.Empty
        Dim ie As String = String.Empty
        Dim im As String = String.Empty

        If modoSAT = "Homologacao" Then
            cnpj = "82373077000171"
            ie = "111111111111"
            im = "123123"
        ElseIf modoSAT = "Producao" Then
            cnpj = Fu_le_Meuini("SAT", "CNPJ", 15)
            ie = Fu_le_Meuini("SAT", "InscricaoEstadual", 20)
            im = Fu_le_Meuini("SAT", "InscricaoMunicipal", 20)
        End If


        XML = "<emit>"
        objLogFile.WriteLine(XML)

        XML = "<CNPJ>" & cnpj & "</CNPJ>"
        objLogFile.WriteLine(XML)
        XML = "<IE>" & ie & "</IE>"
        objLogFile.WriteLine(XML)
        ' Comparing a string with Nothing in VB treats Nothing as an empty string, so IM is
        ' written only when the municipal registration has text after trimming.
        If Trim(im) <> Nothing Then
            XML = "<IM>" & im & "</IM>"
            objLogFile.WriteLine(XML)
        End If


        XML = "<indRatISSQN>" & "N" & "</indRatISSQN>"
        objLogFile.WriteLine(XML)

        XML = "</emit>"
        objLogFile.WriteLine(XML)


    End Sub
    Public Sub DESTINATARIO()
        ' Reloads the order header into the shared PedidoTotais, which INFORMACOES_ADICIONAIS and
        ' GravaPedidoRejeitado read later. When the order is missing, the method returns before
        ' writing dest, so the document has no dest element.
        PedidoTotais = BLLPedidoTotais.ConsultarPedidoTotais(NumPedido)
        'CNPJ ou CPF  , 0  é CONSUMIDOR
        'BUSCA CLIENTE, SE HOUVER
        If PedidoTotais Is Nothing Then
            MsgBox("Pedido não encontrado: " & NumPedido, MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' Cleared so a document number from a previous sale cannot carry over when this order has
        ' no registered customer.
        cCNPJCPF = ""
        ' Codes "0" and "00000" mean an unregistered consumer, so there is no customer record to
        ' look up.
        If PedidoTotais.cliente <> "0" And PedidoTotais.cliente <> "00000" Then
            'Então traz somente CNPJ OU CPF DO CLIENTE'
            Sql = "SELECT RazaoSocial, CgcCpf, Rua, Numero, Complemento, Bairro, Cidade, Estado  FROM clientes, "
            Sql = Sql & "Enderecos WHERE CodCli = CodigoCliente And CodigoCliente =" & PedidoTotais.cliente
            Try
                ' Reuses the shared Conexao if it is still open and opens it otherwise. The
                ' Finally below closes it and the reader.
                If Conexao.State = 0 Then Conexao.Open()
                cmd = New OleDb.OleDbCommand(Sql, Conexao)
                MyDR = cmd.ExecuteReader()
                If MyDR.Read Then
                    ' Dots and dashes are removed from the stored document number. For example
                    ' "123.456.789-01" becomes "12345678901", whose 11 digits are later written as
                    ' CPF.
                    If IsDBNull(MyDR("CgcCpf")) Then
                        cCNPJCPF = ""
                    Else : cCNPJCPF = Replace(Replace(MyDR("CgcCpf"), ".", ""), "-", "")
                    End If

                    ' Null columns fall back to empty text, or to 0 for the number. An ampersand
                    ' in the name becomes "e" so the name can go into the XML as text.
                    If IsDBNull(MyDR("RazaoSocial")) Then
                        cNomeCli = ""
                    Else : cNomeCli = Replace(MyDR("RazaoSocial"), "&", "e")
                    End If

                    If IsDBNull(MyDR("Rua")) Then
                        cEndereco = ""
                    Else : cEndereco = MyDR("Rua")
                    End If


                    If IsDBNull(MyDR("Numero")) Then
                        cNumero = 0
                    Else : cNumero = MyDR("Numero")
                    End If

                    If IsDBNull(MyDR("Complemento")) Then
                        cComplemento = ""
                    Else : cComplemento = MyDR("Complemento")
                    End If

                    If IsDBNull(MyDR("Bairro")) Then
                        cBairro = ""
                    Else : cBairro = MyDR("Bairro")
                    End If

                    If IsDBNull(MyDR("Cidade")) Then
                        cMunicipio = ""
                    Else : cMunicipio = MyDR("Cidade")
                    End If

                    If IsDBNull(MyDR("Estado")) Then
                        cUF = ""
                    Else : cUF = MyDR("Estado")
                    End If
                End If
            Catch ex As Exception
                MsgBox("Erro ao Busca Cliente XML " & Err.Description, MsgBoxStyle.Critical)
            Finally
                If Conexao.State = ConnectionState.Open Then Conexao.Close()
                MyDR.Close()
            End Try
        End If


        XML = "<dest>"
        objLogFile.WriteLine(XML)


        'CPF  OU CNPJ
        If cCNPJCPF = "" Then
            If ImpCpfCnpj <> "" Then 'Caso informe o Cpf no momento do recebimento
                ImpCpfCnpj = Replace(ImpCpfCnpj, "-", "").Replace(".", "").Replace("/", "")
                If Len(ImpCpfCnpj) = 11 Then
                    XML = "<CPF>" & ImpCpfCnpj & "</CPF>"
                    objLogFile.WriteLine(XML)
                ElseIf Len(ImpCpfCnpj) = 14 Then
                    XML = "<CNPJ>" & ImpCpfCnpj & "</CNPJ>"
                    objLogFile.WriteLine(XML)
                End If
                ' VB converts the string to a number for this comparison, so both "0" and "00000"
                ' match. For unregistered consumers, the typed number is saved on the order's nome
                ' column.
                If PedidoTotais.cliente = 0 Then
                    'Grava no Pedido
                    atualizaNomeNoPedido(ImpCpfCnpj)
                End If
                ' Copied into cCNPJCPF so later code sees the document number that was used for
                ' this sale.
                cCNPJCPF = ImpCpfCnpj
            End If

        Else

            ' A document from the customer record is written the same way, by length: 11 digits
            ' gives CPF, 14 gives CNPJ, and any other length gives no tag.
            If Len(cCNPJCPF) = 11 Then
                XML = "<CPF>" & cCNPJCPF & "</CPF>"
                objLogFile.WriteLine(XML)
            ElseIf Len(cCNPJCPF) = 14 Then
                XML = "<CNPJ>" & cCNPJCPF & "</CNPJ>"
                objLogFile.WriteLine(XML)
            End If

            'Nome Razão Social
            If cNomeCli <> "Consumidor" Then
                XML = "<xNome>" & Trim(ValidaDescricao(cNomeCli)) & "</xNome>"
                objLogFile.WriteLine(XML)
            End If

        End If
        XML = "</dest>"
        objLogFile.WriteLine(XML)
    End Sub
    ''' <summary>
    ''' Replaces the shared Conexao with a new connection. OleDb binds the ? markers by position,
    ''' not by name, so the two parameters must be added in the order of the markers in the UPDATE.
    ''' </summary>
    Public Sub atualizaNomeNoPedido(cnpfcpf As String)
        Conexao = New OleDbConnection(ConnectionString)
        Dim str As String = "UPDATE pedidos SET nome = ? where número = ?"

        Try
            cmd = New OleDbCommand(str, Conexao)
            cmd.Parameters.AddWithValue("@nome", cnpfcpf)
            cmd.Parameters.AddWithValue("@numero", NumPedido)
            Conexao.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Ocorreram Erros Durante Atualziação de Nome Para CPF-CNPJ. " & Err.Description)
        Finally
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Writes a delivery address block from the address fields filled by DESTINATARIO, so it can
    ''' only produce meaningful data after that method has run for the same order. The values are
    ''' written as stored, without ValidaDescricao cleaning.
    ''' </summary>
    Public Sub ENTREGA()
        ''---------Entrega-------------'
        If Trim(cNomeCli) <> "Consumidor" Then
            XML = "<entrega>"

            objLogFile.WriteLine(XML)

            XML = "<xLgr>" & cEndereco & "</xLgr>"
            objLogFile.WriteLine(XML)

            XML = "<nro>" & cNumero & "</nro>"
            objLogFile.WriteLine(XML)

            XML = "<xCpl>" & cComplemento & "</xCpl>"
            objLogFile.WriteLine(XML)

            XML = "<xBairro>" & cBairro & "</xBairro>"
            objLogFile.WriteLine(XML)

            XML = "<xMun>" & cMunicipio & "</xMun>"
            objLogFile.WriteLine(XML)

            XML = "<UF>" & cUF & "</UF>"
            objLogFile.WriteLine(XML)

            XML = "</entrega>"
            objLogFile.WriteLine(XML)
        End If
    End Sub
    ''' <summary>
    ''' cont is a position counter, not an item count: each flagged DESCONTO or FRETE/POSTAGEM row
    ''' adds one up front, then every product row written adds one. The rounding correction in
    ''' MontandoxmlProdutos therefore lands on the row where cont reaches ListaItensDoPedido.Count.
    ''' Example: 5 rows (3 products, DESCONTO, FRETE) start cont at 2, and it reaches 5 on the third
    ''' product.
    ''' </summary>
    Public Sub PRODUTOSeIMPOSTOS()
        ' The loop below walks ListaItensDoPedido after this call. numItem restarts so the first
        ' det gets nItem 1.
        BLLPedidoItens.ConsultarPedidoItens(NumPedido)
        numItem = 0
        ' Both apportionment queries must run before the loop, because MontandoxmlProdutos reads
        ' rProdDesconto, rVDesc, rVTotal, rProdFrete and rVFrete.
        Call RateioDesconto(NumPedido)
        If rProdDesconto = True Then
            cont += 1
        End If
        Call RateioFrete(NumPedido)
        If rProdFrete = True Then
            cont += 1
        End If
        For i As Integer = 0 To ListaItensDoPedido.Count - 1
            Dim codProd As String = ListaItensDoPedido(i).produto
            ModelProdutos = BLLProdutos.ConsultarProdutos(codProd)
            ' Discount and freight lines are not written as items. Their amounts reach the
            ' document only as the per-item vDesc and vOutro shares.
            If Trim(ModelProdutos.Descricao.ToUpper) <> "DESCONTO" And Trim(ModelProdutos.Descricao.ToUpper) <> "FRETE" And Trim(ModelProdutos.Descricao.ToUpper) <> "POSTAGEM" Then
                cont += 1
                MontandoxmlProdutos(ModelProdutos, ListaItensDoPedido(i))
            End If
        Next
        ' Clears the per-sale state here, so a later sale on the same instance starts with no
        ' leftover position, sums, flags or items.
        cont = 0
        totalRateio = 0
        totalFRateio = 0
        rProdDesconto = False
        rProdFrete = False
        ListaItensDoPedido.Clear()
        ' Runs after the loop, so every product that lacked a unit appears in one message.
        AlertaProdutos()
    End Sub
    ''' <summary>
    ''' Writes one det element for one order line: product data, then the discount and freight
    ''' shares, then the tax group. numItem is shared and counts only the lines actually written, so
    ''' nItem stays consecutive even when discount and freight lines are skipped.
    ''' </summary>
    Private Sub MontandoxmlProdutos(Produtos As Model_Produtos, PedidoItens As Model_PedidoItens)
        'Produtos
        numItem = numItem + 1
        XML = "<det nItem='" & Trim(numItem) & "'>"
        objLogFile.WriteLine(XML)

        XML = "<prod>"
        objLogFile.WriteLine(XML)

        XML = "<cProd>" & Produtos.Codigo & "</cProd>"
        objLogFile.WriteLine(XML)

        XML = "<xProd>" & Trim(ValidaDescricao(PedidoItens.Descrição)) & "</xProd>"
        objLogFile.WriteLine(XML)
        'Finalidade Sim = NFE, Não = SAT
        If Produtos.NCM <> "" Then
            XML = "<NCM>" & Produtos.NCM & "</NCM>"
            objLogFile.WriteLine(XML)
        End If

        Dim codNat As String = String.Empty
        ' The CFOP comes from the rule table keyed by the product's tax situation. When no rule
        ' exists, buscaCFOP shows a warning and 0 is written.
        codNat = buscaCFOP(Produtos.SitTributária) ''Natureza de Operação Sim = NFE, Não = SAT

        XML = "<CFOP>" & codNat & "</CFOP>"
        objLogFile.WriteLine(XML)
        '-------------------------------------------------

        XML = "<uCom>" & Trim(ValidaUnidadeComercial(Produtos.Unidade, Produtos.Codigo)) & "</uCom>"
        objLogFile.WriteLine(XML)

        ' Format uses the current culture, which may put a comma in the decimal part. Every amount
        ' is therefore passed through Replace so the XML carries a dot, for example "12,50"
        ' becomes "12.50".
        XML = "<qCom>" & Replace(Format(PedidoItens.qte, "#0.###0"), ",", ".") & "</qCom>"
        objLogFile.WriteLine(XML)

        XML = "<vUnCom>" & Replace(Format(PedidoItens.valor, "##0.00"), ",", ".") & "</vUnCom>"
        objLogFile.WriteLine(XML)

        XML = "<indRegra>" & "A" & "</indRegra>"
        objLogFile.WriteLine(XML)

        ' A share is the line's percentage of rVTotal applied to rVDesc. For example, with rVTotal
        ' 200, a line worth 50 and rVDesc 20: 50 / 200 * 100 = 25, and 20 / 100 * 25 = 5.00.
        If rProdDesconto = True Then
            Dim valorRateioDescontoItem As Decimal = (PedidoItens.valor * PedidoItens.qte)
            valorRateioDescontoItem = ((valorRateioDescontoItem / rVTotal) * 100)
            valorRateioDescontoItem = ((rVDesc / 100) * valorRateioDescontoItem)
            totalRateio += Format(valorRateioDescontoItem, "##,##0.00")

            ' Each share was added to totalRateio already rounded, so the difference here is
            ' exactly the cents lost to rounding, and the row at the cont position absorbs it.
            ' Example: 10.00 over three equal items gives 3.33 each, totalRateio 9.99, so this
            ' item gets 3.3333 + 0.01, written as 3.34. That position is the last product
            ' written.
            If ListaItensDoPedido.Count = cont Then
                If totalRateio < rVDesc Then
                    valorRateioDescontoItem = valorRateioDescontoItem + (rVDesc - totalRateio)
                ElseIf totalRateio > rVDesc Then
                    valorRateioDescontoItem = valorRateioDescontoItem - (totalRateio - rVDesc)
                End If
            End If

            ' A line that also has its own discount gets that discount plus its share of the order
            ' discount in the same vDesc.
            If PedidoItens.desconto <> 0 Then
                XML = "<vDesc>" & Replace(Format(PedidoItens.desconto + valorRateioDescontoItem, "##0.00"), ",", ".") & "</vDesc>"
                objLogFile.WriteLine(XML)
            Else
                XML = "<vDesc>" & Replace(Format(valorRateioDescontoItem, "##0.00"), ",", ".") & "</vDesc>"
                objLogFile.WriteLine(XML)
            End If

        Else
            ' Without an order-level discount, vDesc appears only for lines with their own
            ' discount.
            If PedidoItens.desconto <> 0 Then
                XML = "<vDesc>" & Replace(Format(PedidoItens.desconto, "##0.00"), ",", ".") & "</vDesc>"
                objLogFile.WriteLine(XML)
            End If
        End If

        ' Freight is spread with the same proportion as the discount and written as vOutro. For
        ' example, rVFrete 10 over three equal lines gives 3.33 and 3.33, and the line at the cont
        ' position gets 3.34.
        If rProdFrete = True Then
            Dim valorRateioFreteItem As Decimal = (PedidoItens.valor * PedidoItens.qte)
            valorRateioFreteItem = ((valorRateioFreteItem / rVTotal) * 100)
            valorRateioFreteItem = ((rVFrete / 100) * valorRateioFreteItem)
            totalFRateio += Format(valorRateioFreteItem, "##,##0.00")

            If ListaItensDoPedido.Count = cont Then
                If totalFRateio < rVFrete Then
                    valorRateioFreteItem += rVFrete - totalFRateio
                ElseIf totalFRateio > rVFrete Then
                    valorRateioFreteItem -= totalFRateio - rVFrete
                End If
            End If

            XML = "<vOutro>" & Replace(Format(valorRateioFreteItem, "##0.00"), ",", ".") & "</vOutro>"
            objLogFile.WriteLine(XML)
        End If


        'TAG CEST
        If Produtos.CEST.Trim <> "" Then
            XML = "<obsFiscoDet xCampoDet=""Cod. CEST"">"
            objLogFile.WriteLine(XML)
            XML = "<xTextoDet>" & Produtos.CEST & "</xTextoDet>"
            objLogFile.WriteLine(XML)
            XML = "</obsFiscoDet>"
            objLogFile.WriteLine(XML)
        End If

        XML = "</prod>"
        objLogFile.WriteLine(XML)
        'TAG IMPOSTO'
        Call tagImpostos(Produtos, PedidoItens)
        XML = "</det>"
        objLogFile.WriteLine(XML)
    End Sub
    ''' <summary>
    ''' Makes text safe for the document. First, the UTF-8 bytes are converted to windows-1252 and
    ''' decoded again, so characters outside that code page become "?", which is removed at the end.
    ''' Then each character found in comAcento is swapped for the character at the same position in
    ''' semAcento.
    ''' </summary>
    Public Function ValidaDescricao(Descri As String) As String
        Dim Desc As String = String.Empty
        Dim EnodingOrigem As Encoding = Encoding.GetEncoding("windows-1252")
        Dim EnodingDestino As Encoding = Encoding.GetEncoding("utf-8")

        Descri = EnodingOrigem.GetString(Encoding.Convert(EnodingDestino, EnodingOrigem, EnodingDestino.GetBytes(Descri)))

        ' The two strings must stay the same length and aligned position by position. The tail
        ' maps "*", "°", "/", "." and "º" to a space, "," to "." and "&" to "e". For example "CAFÉ
        ' 1/2, PÃO" becomes "CAFE 1 2. PAO".
        Dim comAcento As String = "áàãâäéèêëíìîïóòõôöúùûüçÁÀÃÂÄÉÈÊËÍÌÎÏÓÒÕÖÔÚÙÛÜÇ*°,/.&º"
        Dim semAcento As String = "aaaaaeeeeiiiiooooouuuucAAAAAEEEEIIIIOOOOOUUUUC  .  e "
        For i As Integer = 0 To Descri.Length - 1
            If comAcento.IndexOf(Convert.ToChar((Descri.Substring(i, 1)))) >= 0 Then
                Dim j As Integer = (comAcento.IndexOf(Convert.ToChar((Descri.Substring(i, 1)))))
                Desc += semAcento.Substring(j, 1)
            Else
                Desc += Descri.Substring(i, 1)
            End If
        Next

        ' Removes parentheses, dashes and question marks. The two Replace calls on spaces turn
        ' runs of two to four spaces into one space.
        Desc = Desc.ToString.Replace("(", "").ToString.Replace(")", "").ToString.Replace("-", "").ToString.Replace("   ", " ").ToString.Replace("  ", " ").ToString.Replace("?", "")
        Return Trim(Desc)
    End Function
    ''' <summary>
    ''' A null or blank unit becomes "UN", so the device accepts the line. The product code is added
    ''' to alertaUCom for the warning shown after the loop.
    ''' </summary>
    Private Function ValidaUnidadeComercial(uCom As String, codProd As String) As String
        Dim uComercial As String = String.Empty
        If IsDBNull(uCom) Then
            uComercial = "UN"
            alertaUCom += "Produto: " & codProd & " sem Unidade Comercial, verificar!" & vbCrLf
        ElseIf Trim(uCom) = String.Empty Then
            uComercial = "UN"
            alertaUCom += "Produto: " & codProd & " sem Unidade Comercial, verificar!" & vbCrLf
        Else
            uComercial = uCom
        End If
        Return uComercial
    End Function
    ''' <summary>
    ''' Scans the order's lines (lançamento &lt;&gt; 0) joined to their products. It sets the
    ''' discount flag and amount and sums rVTotal. When several descriptions start with DESCONTO,
    ''' the last row read wins. The discount line's own value is included in rVTotal, and only FRETE
    ''' and POSTAGEM lines are left out.
    ''' </summary>
    Public Sub RateioDesconto(numPed As String)
        rVTotal = 0
        rVDesc = 0

        Try


            Sql = "SELECT estoque_descrição as DC, (valor*qte) as V, desconto as DT from pedidos pe inner join produtos pr on pe.produto = pr.estoque_codigo "
            Sql = Sql & " where lançamento <> 0 and número = ?"

            ' Replaces the shared Conexao. The ? marker is positional, so the single parameter
            ' binds to número regardless of its name.
            Conexao = New OleDbConnection(ConnectionString)
            If Conexao.State = 0 Then Conexao.Open()
            cmd = New OleDbCommand(Sql, Conexao)
            cmd.Parameters.AddWithValue("@numero", numPed)
            MyDR = cmd.ExecuteReader

            While MyDR.Read
                ' A prefix test, so descriptions such as "DESCONTO 10%" also count as the discount
                ' line. The amount comes from the desconto column, not from value times quantity.
                If Mid(Trim(MyDR("DC").ToString.ToUpper), 1, 8) = "DESCONTO" Then
                    rVDesc = MyDR("DT")
                    rProdDesconto = True
                End If

                If Trim(MyDR("DC").ToString.ToUpper) <> "FRETE" And Trim(MyDR("DC").ToString.ToUpper) <> "POSTAGEM" Then
                    rVTotal += MyDR("V")
                End If


            End While
        Catch ex As Exception
            MsgBox("Function Rateio Desconto " & ex.Message)
        Finally
            MyDR.Close()
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Finds the freight line by an exact FRETE or POSTAGEM description and keeps its value times
    ''' quantity. The last matching row wins. If the query fails, the message appears and rVFrete
    ''' stays 0.
    ''' </summary>
    Public Sub RateioFrete(numPed As String)
        rVFrete = 0
        Try


            Sql = "SELECT estoque_descrição as DC, (valor*qte) as V from pedidos pe inner join produtos pr on pe.produto = pr.estoque_codigo "
            Sql = Sql & " where lançamento <> 0 and número = ?"

            Conexao = New OleDbConnection(ConnectionString)
            If Conexao.State = 0 Then Conexao.Open()
            cmd = New OleDbCommand(Sql, Conexao)
            cmd.Parameters.AddWithValue("@numero", numPed)
            MyDR = cmd.ExecuteReader

            While MyDR.Read
                If Trim(MyDR("DC").ToString.ToUpper) = "FRETE" Or Trim(MyDR("DC").ToString.ToUpper) = "POSTAGEM" Then
                    rVFrete = MyDR("v")
                    rProdFrete = True
                End If
            End While
        Catch ex As Exception
            MsgBox("Function Rateio Frete " & ex.Message)
        Finally
            MyDR.Close()
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Looks up the CFOP for the product's tax situation among the SAT rules for state SP and
    ''' person type F in the NF-e database. A Nothing CST is sent as an empty string.
    ''' CloseConnection makes closing the reader also close the connection. When no rule exists, the
    ''' user is warned and 0 is returned.
    ''' </summary>
    Public Function buscaCFOP(cst As String) As Integer
        Dim Cfop As String = String.Empty
        Try
            Sql = "SELECT CFOP FROM SitTributaria WHERE estado = 'SP' And natureza = 'SAT' And pessoa = 'F' and SitTributaria = ?"
            conexaoNfe = New OleDbConnection(ConnectionStringNFe)
            If conexaoNfe.State = 0 Then conexaoNfe.Open()
            cmd = New OleDbCommand(Sql, conexaoNfe)
            cmd.Parameters.AddWithValue("@cst", If(cst, String.Empty))
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.Read = False Then
                MsgBox("Não existe regras cadastrada para Natureza: SAT e CST: " & cst, MsgBoxStyle.Exclamation, "!")
                Cfop = 0
            Else
                Cfop = MyDR("CFOP")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If conexaoNfe.State = ConnectionState.Open Then conexaoNfe.Close()
            MyDR.Close()
        End Try
        Return Cfop
    End Function
    ''' <summary>
    ''' Writes the imposto group for one line: ICMS from the product's rule, PIS and COFINS from the
    ''' Geral section of the ini, and the PISST and COFINSST groups. At the end it adds this line's
    ''' amounts to TotalPIS, TotalCOFINS and TotalImposto.
    ''' </summary>
    Private Sub tagImpostos(Produtos As Model_Produtos, PedidoItens As Model_PedidoItens)

        XML = "<imposto>"
        objLogFile.WriteLine(XML)

        XML = "<ICMS>"
        objLogFile.WriteLine(XML)
        Call tagICMS(Produtos)
        XML = "</ICMS>"
        objLogFile.WriteLine(XML)

        XML = "<PIS>"
        objLogFile.WriteLine(XML)

        Dim Pis As String
        ' The ini rate is read with a dot. The dot is turned into a comma for CDec and back into a
        ' dot for the XML. An empty ini value gives "0.0000".
        If Fu_le_Meuini("Geral", "Pis", 6) <> "" Then
            Pis = Replace(Fu_le_Meuini("Geral", "Pis", 6), ".", ",")
            Pis = Format(CDec(Pis), "0.###0")
            Pis = Replace(Pis, ",", ".")
        Else
            Pis = "0.0000"
        End If

        ' CST 01 and 02 write the same PISAliq group, whose base vBC is the unit value, not value
        ' times quantity.
        If Fu_le_Meuini("Geral", "CSTPis", 3) = "01" Then
            XML = "<PISAliq>"
            objLogFile.WriteLine(XML)

            XML = "<CST>" & Fu_le_Meuini("Geral", "CSTPis", 3) & "</CST>"
            objLogFile.WriteLine(XML)

            XML = "<vBC>" & Replace(Format(PedidoItens.valor, "##0.00"), ",", ".") & "</vBC>"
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

            XML = "<vBC>" & Replace(Format(PedidoItens.valor, "##0.00"), ",", ".") & "</vBC>"
            objLogFile.WriteLine(XML)

            XML = "<pPIS>" & Pis & "</pPIS>"
            objLogFile.WriteLine(XML)

            XML = "</PISAliq>"
            objLogFile.WriteLine(XML)
        End If


        ' CST 03 is a quantity-based group. The quantity is written as is and the rate per unit as
        ' 0.
        If Fu_le_Meuini("Geral", "CSTPis", 3) = "03" Then
            XML = "<PISQte>"
            objLogFile.WriteLine(XML)

            XML = "<CST>" & Fu_le_Meuini("Geral", "CSTPis", 3) & "</CST>"
            objLogFile.WriteLine(XML)

            XML = "<qBCProd>" & PedidoItens.qte & "</qBCProd>"
            objLogFile.WriteLine(XML)

            XML = "<vAliqProd>" & "0" & "</vAliqProd>"
            objLogFile.WriteLine(XML)

            XML = "</PISQte>"
            objLogFile.WriteLine(XML)
        End If


        ' CST 04 to 09 are written as PISNT, and 49 below as PISSN. Any CST not handled in this sequence
        ' leaves the PIS element empty.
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


        ' Comparing with Nothing also matches an empty ini value, so a missing CSTPis falls into
        ' PISOutr, where CST 99 is written.
        If Fu_le_Meuini("Geral", "CSTPis", 3) = "99" Or Fu_le_Meuini("Geral", "CSTPis", 3) = Nothing Then

            XML = "<PISOutr>"
            objLogFile.WriteLine(XML)

            XML = "<CST>" & "99" & "</CST>"
            objLogFile.WriteLine(XML)

            XML = "<vBC>" & Replace(Format(PedidoItens.valor, "##0.00"), ",", ".") & "</vBC>"
            objLogFile.WriteLine(XML)

            XML = "<pPIS>" & Pis & "</pPIS>"
            objLogFile.WriteLine(XML)

            XML = "</PISOutr>"
            objLogFile.WriteLine(XML)

        End If


        XML = "</PIS>"
        objLogFile.WriteLine(XML)
        '----------------------------------------------------------------
        XML = "<PISST>"
        objLogFile.WriteLine(XML)

        XML = "<vBC>" & Replace(Format(PedidoItens.valor, "##0.00"), ",", ".") & "</vBC>"
        objLogFile.WriteLine(XML)

        XML = "<pPIS>" & Pis & "</pPIS>"
        objLogFile.WriteLine(XML)

        XML = "</PISST>"
        objLogFile.WriteLine(XML)

        '----------------------------------------------------------------
        XML = "<COFINS>"
        objLogFile.WriteLine(XML)

        Dim cofins As String
        If Fu_le_Meuini("Geral", "Cofins", 6) <> "" Then
            cofins = Replace(Fu_le_Meuini("Geral", "Cofins", 6), ".", ",")
            cofins = Format(CDec(cofins), "0.###0")
            cofins = Replace(cofins, ",", ".")
        Else
            cofins = "0.0000"
        End If
        ' COFINS follows the same CST branches as PIS, with COFINSAliq for 01 and 02.
        If Fu_le_Meuini("Geral", "CSTCofins", 3) = "01" Or Fu_le_Meuini("Geral", "CSTCofins", 3) = "02" Then
            XML = "<COFINSAliq>"
            objLogFile.WriteLine(XML)

            XML = "<CST>" & Fu_le_Meuini("Geral", "CSTCofins", 3) & "</CST>"
            objLogFile.WriteLine(XML)

            XML = "<vBC>" & Replace(Format(PedidoItens.valor, "##0.00"), ",", ".") & "</vBC>"
            objLogFile.WriteLine(XML)

            XML = "<pCOFINS>" & cofins & "</pCOFINS>"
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

            ' Unlike PISQte, the quantity-based COFINS rate is taken straight from the ini,
            ' trimmed and with a comma turned into a dot.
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


        If Fu_le_Meuini("Geral", "CSTCofins", 3) = "99" Or Fu_le_Meuini("Geral", "CSTCofins", 3) = Nothing Then

            XML = "<COFINSOutr>"
            objLogFile.WriteLine(XML)

            XML = "<CST>" & "99" & "</CST>"
            objLogFile.WriteLine(XML)

            XML = "<vBC>" & Replace(Format(PedidoItens.valor, "##0.00"), ",", ".") & "</vBC>"
            objLogFile.WriteLine(XML)

            XML = "<pCOFINS>" & cofins & "</pCOFINS>"
            objLogFile.WriteLine(XML)

            XML = "</COFINSOutr>"
            objLogFile.WriteLine(XML)
        End If

        XML = "</COFINS>"
        objLogFile.WriteLine(XML)

        '----------------------------------------------------------------
        XML = "<COFINSST>"
        objLogFile.WriteLine(XML)

        XML = "<vBC>" & Replace(Format(PedidoItens.valor, "##0.00"), ",", ".") & "</vBC>"
        objLogFile.WriteLine(XML)

        XML = "<pCOFINS>" & cofins & "</pCOFINS>"
        objLogFile.WriteLine(XML)

        XML = "</COFINSST>"
        objLogFile.WriteLine(XML)

        XML = "</imposto>"
        objLogFile.WriteLine(XML)

        ' Val reads a dot as the decimal separator, which matches the dotted rate strings built
        ' above. For example, a unit value of 10 and a rate of "1.65" add 0.165.
        TotalPIS += (PedidoItens.valor / 100) * Val(Pis)
        TotalCOFINS += (PedidoItens.valor / 100) * Val(cofins)
        ' TributoST is a percentage of the line's gross value, and the running total is rounded to
        ' cents at each addition. For example, TributoST 30, quantity 2 and value 10 add 6.00.
        TotalImposto = Format(TotalImposto + ((Produtos.TributoST * (PedidoItens.qte * PedidoItens.valor)) / 100), "0.00")


    End Sub
    ''' <summary>
    ''' The product's tax situation is mapped to an NF-e ICMS code through the SAT rules. A
    ''' three-character code is one origin digit plus a two-digit CST, for example "060" gives
    ''' ICMS40 with Orig 0 and CST 60. Any other length is read as origin plus a three-digit CSOSN,
    ''' for example "0102" gives ICMSSN102. Codes outside these lists, or a missing rule, leave the
    ''' ICMS element empty.
    ''' </summary>
    Private Sub tagICMS(produtos As Model_Produtos)
        Dim icmsPersonalizado As String = String.Empty
        'BuSCA PARA ICMS SAT DS SITUACOES TRIBUTARIAS SAT PARAMETROS NFE
        Sql = "SELECT SitTributariaNFe FROM SitTributaria WHERE estado = 'SP' And "
        Sql = Sql & " natureza = 'SAT' And pessoa = 'F' and SitTributaria = ?"
        Try
            conexaoNfe = New OleDbConnection(ConnectionStringNFe)
            If conexaoNfe.State = 0 Then conexaoNfe.Open()
            cmd = New OleDbCommand(Sql, conexaoNfe)
            cmd.Parameters.AddWithValue("@cst", If(produtos.SitTributária, String.Empty))
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.Read = False Then
                MsgBox("Não existe regras cadastrada para Natureza: SAT e CST: " & produtos.SitTributária, MsgBoxStyle.Exclamation, "!")
            Else
                icmsPersonalizado = MyDR("SitTributariaNFe")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If conexaoNfe.State = ConnectionState.Open Then conexaoNfe.Close()
            MyDR.Close()
        End Try

        If Len(icmsPersonalizado) = 3 Then
            ' CST 00, 20 and 90 are all written as ICMS00, with the product's ICMS rate using a
            ' dot as decimal separator.
            If Mid(icmsPersonalizado, 2, 2) = "00" Or Mid(icmsPersonalizado, 2, 2) = "20" Or Mid(icmsPersonalizado, 2, 2) = "90" Then
                XML = "<ICMS00>"
                objLogFile.WriteLine(XML)

                XML = "<Orig>" & Mid(icmsPersonalizado, 1, 1) & "</Orig>"
                objLogFile.WriteLine(XML)

                XML = "<CST>" & Mid(icmsPersonalizado, 2, 2) & "</CST>"
                objLogFile.WriteLine(XML)

                XML = "<pICMS>" & Replace(produtos.Icms, ",", ".") & "</pICMS>"
                objLogFile.WriteLine(XML)

                XML = "</ICMS00>"
                objLogFile.WriteLine(XML)
            End If
            If Mid(icmsPersonalizado, 2, 2) = "40" Or Mid(icmsPersonalizado, 2, 2) = "41" Or Mid(icmsPersonalizado, 2, 2) = "50" Or Mid(icmsPersonalizado, 2, 2) = "60" Then

                XML = "<ICMS40>"
                objLogFile.WriteLine(XML)

                XML = "<Orig>" & Mid(icmsPersonalizado, 1, 1) & "</Orig>"
                objLogFile.WriteLine(XML)

                XML = "<CST>" & Mid(icmsPersonalizado, 2, 2) & "</CST>"
                objLogFile.WriteLine(XML)

                XML = "</ICMS40>"
                objLogFile.WriteLine(XML)
            End If
        Else
            ' Characters 2 to 4 form the CSOSN. CSOSN 102, 300 and 500 share the rate-less
            ' ICMSSN102 group, and 900 writes ICMSSN900 with the rate.
            Select Case Mid(icmsPersonalizado, 2, 3)
                Case "102", "300", "500"
                    XML = "<ICMSSN102>"
                    objLogFile.WriteLine(XML)

                    XML = "<Orig>" & Mid(icmsPersonalizado, 1, 1) & "</Orig>"
                    objLogFile.WriteLine(XML)

                    XML = "<CSOSN>" & Mid(icmsPersonalizado, 2, 3) & "</CSOSN>"
                    objLogFile.WriteLine(XML)

                    XML = "</ICMSSN102>"
                    objLogFile.WriteLine(XML)
            End Select

            If Mid(icmsPersonalizado, 2, 3) = "900" Then
                XML = "<ICMSSN900>"
                objLogFile.WriteLine(XML)

                XML = "<Orig>" & Mid(icmsPersonalizado, 1, 1) & "</Orig>"
                objLogFile.WriteLine(XML)

                XML = "<CSOSN>" & Mid(icmsPersonalizado, 2, 3) & "</CSOSN>"
                objLogFile.WriteLine(XML)

                XML = "<pICMS>" & Replace(produtos.Icms, ",", ".") & "</pICMS>"
                objLogFile.WriteLine(XML)

                XML = "</ICMSSN900>"
                objLogFile.WriteLine(XML)

            End If
        End If
    End Sub
    Private Sub AlertaProdutos()
        If alertaUCom <> String.Empty Then
            ' Shown once per sale, then cleared, so the next sale starts without old warnings.
            MsgBox(alertaUCom & vbCrLf & "Definido *UN* para validação do SAT", MsgBoxStyle.Exclamation, "Atenção!")
            alertaUCom = String.Empty
        End If
    End Sub
    Public Sub TOTAIS()

        ' Refreshes the shared PedidoTotais, which INFORMACOES_ADICIONAIS uses for the observation
        ' text.
        PedidoTotais = BLLPedidoTotais.ConsultarPedidoTotais(NumPedido)

        '            SEGUNDO LINHA DE CONTROLE
        'ALEM DOS CAMPOS DO PEDIDOIMPRESSAO,
        'A LOJA NECESSITA DE UM CONTADOR COM NUMEROS
        'SEQUENCIAIS E UMA LOGICA QUE DEFINA A SITUAÇAO DA VENDA
        'PARA INCLUSÃO DOS DADOS NESSE ARQUIVO
        '*************************************************

        XML = "<total>"
        objLogFile.WriteLine(XML)

        ' TAG <vCFeLei12741>
        Dim vTotTrib As String = Replace(Format(TotalImposto, "0.00"), ",", ".")
        XML = "<vCFeLei12741>" & vTotTrib & "</vCFeLei12741>"
        objLogFile.WriteLine(XML)
        TotalImposto = Nothing
        XML = "</total>"
        objLogFile.WriteLine(XML)
    End Sub
    ''' <summary>
    ''' Payment amounts come from one of two sources. In "Busca" mode,
    ''' Relaciona_FormasPagto_e_Valores is called for the order and the change field is set to 0.
    ''' Otherwise the receipt screen's fields are read and their positive amounts are added to the
    ''' shared totals. CDbl throws on non-numeric text, and that exception is caught in GeraXML.
    ''' </summary>
    Public Sub PAGAMENTO()
        Dim Busca_Frente As New cTotais_e_FormasPagto
        If TipoEmissaoSAT = "Busca" Then
            Busca_Frente.Relaciona_FormasPagto_e_Valores(NumPedido)
            FrmRecebimento.txtTroco.Text = 0 ' no SAT sempre zera o troco pois ele traz a lista de valores totais recebidos
        Else
            'Cada operação de RECEBIMENTO efetuada, grava pra mim os valores de cada forma de pagamento
            '*************************************************************************************

            If CDbl(FrmRecebimento.TxtDinheiro.Text) > 0 Then
                Dinheiro_SAT += CDbl(FrmRecebimento.TxtDinheiro.Text)
            End If
            If CDbl(FrmRecebimento.TxtCheque.Text) > 0 Then
                Cheque_SAT += CDbl(FrmRecebimento.TxtCheque.Text)
            End If
            If CDbl(FrmRecebimento.TxtCartãoDebito.Text) > 0 Then
                CartãoDébito_SAT += CDbl(FrmRecebimento.TxtCartãoDebito.Text)
            End If
            If CDbl(FrmRecebimento.TxtCartãoCrédito.Text) > 0 Then
                CartaoCredito_SAT += CDbl(FrmRecebimento.TxtCartãoCrédito.Text)
            End If
            If CDbl(FrmRecebimento.TxtOutros.Text) > 0 Then
                Outros_SAT += CDbl(FrmRecebimento.TxtOutros.Text)
            End If
            If CDbl(FrmRecebimento.txtTroco.Text) > 0 Then
                Troco_SAT += CDbl(FrmRecebimento.txtTroco.Text)
            End If

        End If
        '**************************************************************
        'Os valores já conferem com o XML

        XML = "<pgto>"
        objLogFile.WriteLine(XML)
        '1 Dinheiro,  Valor Dinheiro menos troco total
        If Dinheiro_SAT <> 0 Then
            XML = "<MP>"
            objLogFile.WriteLine(XML)
            'FORMA DE PAGTO
            XML = "<cMP>" & Format(1, "#00") & "</cMP>"
            objLogFile.WriteLine(XML)
            'VALOR JA MENOS O TROCO
            XML = "<vMP>" & Replace(Format(Dinheiro_SAT - Troco_SAT, "###0.00"), ",", ".") & "</vMP>"
            objLogFile.WriteLine(XML)
            XML = "</MP>"
            objLogFile.WriteLine(XML)
        End If
        ' 2 - CHEQUE
        If Cheque_SAT <> 0 Then
            XML = "<MP>"
            objLogFile.WriteLine(XML)
            'FORMA DE PAGTO
            XML = "<cMP>" & Format(2, "#00") & "</cMP>"
            objLogFile.WriteLine(XML)
            XML = "<vMP>" & Replace(Format(Cheque_SAT, "###0.00"), ",", ".") & "</vMP>"
            objLogFile.WriteLine(XML)
            XML = "</MP>"
            objLogFile.WriteLine(XML)
        End If
        '3 Cartão de Crédito'
        If CartaoCredito_SAT <> 0 Then
            XML = "<MP>"
            objLogFile.WriteLine(XML)
            'FORMA DE PAGTO
            XML = "<cMP>" & Format(3, "#00") & "</cMP>"
            objLogFile.WriteLine(XML)
            XML = "<vMP>" & Replace(Format(CartaoCredito_SAT, "###0.00"), ",", ".") & "</vMP>"
            objLogFile.WriteLine(XML)
            XML = "</MP>"
            objLogFile.WriteLine(XML)
        End If
        ' 4 cartão de Débito
        If CartãoDébito_SAT <> 0 Then
            XML = "<MP>"
            objLogFile.WriteLine(XML)
            'FORMA DE PAGTO
            XML = "<cMP>" & Format(4, "#00") & "</cMP>"
            objLogFile.WriteLine(XML)
            XML = "<vMP>" & Replace(Format(CartãoDébito_SAT, "###0.00"), ",", ".") & "</vMP>"
            objLogFile.WriteLine(XML)
            XML = "</MP>"
            objLogFile.WriteLine(XML)
        End If
        ' 99  outros'
        If Outros_SAT <> 0 Then
            XML = "<MP>"
            objLogFile.WriteLine(XML)
            'FORMA DE PAGTO
            XML = "<cMP>" & Format(99, "#00") & "</cMP>"
            objLogFile.WriteLine(XML)
            XML = "<vMP>" & Replace(Format(Outros_SAT, "###0.00"), ",", ".") & "</vMP>"
            objLogFile.WriteLine(XML)
            XML = "</MP>"
            objLogFile.WriteLine(XML)
        End If


        XML = "</pgto>"
        objLogFile.WriteLine(XML)

    End Sub
    ''' <summary>
    ''' Writes infAdic only when the order has an observation. The text is cleaned, trimmed and cut
    ''' to 5000 characters, then SecurityElement.Escape turns &lt;, &gt;, quotes and apostrophes
    ''' into entities, so the escaped text can be longer than 5000 characters.
    ''' </summary>
    Public Sub INFORMACOES_ADICIONAIS()        '===============Informações Complementares====================
        If Trim(PedidoTotais.obs) <> "" Then
            XML = "<infAdic>"
            objLogFile.WriteLine(XML)

            XML = "<infCpl>" & System.Security.SecurityElement.Escape(Mid(Trim(ValidaDescricao(PedidoTotais.obs)), 1, 5000)) & "</infCpl>"
            objLogFile.WriteLine(XML)

            XML = "</infAdic>"
            objLogFile.WriteLine(XML)
        End If
    End Sub

#End Region
#Region "Sub Envia XML"
    ''' <summary>
    ''' Sends the document and branches on the reply. The device returns a pointer to ANSI text,
    ''' which is split on "|". Index 2 is the result code, 3 the message, 6 the returned CF-e in
    ''' Base64, 8 the key and 9 the amount. A reply of seven fields or fewer is treated as a
    ''' failure, and code "0000" as an approval.
    ''' </summary>
    Public Sub EnviaXML(XML_VENDA As String, NumPedido As String)
        Dim strNumeroEnvio As String

        ' Random.Next excludes its upper bound, so the session number is 1 to 999998, padded to
        ' six digits, for example 42 becomes "000042".
        NumeroSessaoAleatorio = rnd.Next(1, 999999)
        strNumeroEnvio = Format(NumeroSessaoAleatorio, "#000000")

        Retorno = FuncaoSAT.EnviarDadosVenda(strNumeroEnvio, SenhaSAT, XML_VENDA)

        PIPES = Split(Marshal.PtrToStringAnsi(Retorno), "|")
        ' UTF-8 text read as ANSI turns accented letters into two-character sequences. These
        ' replacements restore the words the program compares or shows.
        PIPES(3) = Replace(PIPES(3), "comunicaÃ§Ã£o", "comunicação")
        If PIPES.Length <= 7 Then
            'Então Pedido não enviado a SEFAZ gravar no controle'
            Call GravaPedidoRejeitado()
            log(Now & " Erro no Envio da VENDA SAT|Erro: " & PIPES(2) & " | Pedido: " & NumPedido, App_Path() & "LOGPDV.dat")
            MsgBox(TratamentoException.ExceptionMessageValidate(PIPES(2)), MsgBoxStyle.Critical, "Venda SAT")
            log(Now & " Grava o Pedido Rejeitado, Pedido: " & NumPedido, App_Path() & "LOGPDV.dat")
        Else
            'AQUI A VENDA DEU CERTO, gravando dados no controle
            'Gravando as Emissões Aprovadas
            If PIPES(2) = "0000" Then
                ' Strips the "CFe" prefix so PIPES(8) holds the bare key stored in PedidosSAT.
                ' GeraXMLVendaRetorno adds the prefix back to the file name.
                PIPES(8) = Replace(PIPES(8), "CFe", "")
                Call GravaPedidoAprovado()
                log(Now & " Envio da Venda SAT com Sucesso, Pedido: " & NumPedido, App_Path() & "LOGPDV.dat")
                log(Now & " Grava Pedido Aprovado no Banco SAT ", App_Path() & "LOGPDV.dat")
                'Imprimir venda
                Dim imp As New classImpressaoVendaSAT
                log(Now & " Inicia a impressão do pedido: " & NumPedido, App_Path() & "LOGPDV.dat")

                ' The printing class receives the whole reply array, so PIPES must not be changed
                ' before this call.
                imp.ParametrosImpressao(NumPedido, PIPES)
                log(Now & " Gerando XML de Retorno de Venda ", App_Path() & "LOGPDV.dat")

                Call GeraXMLVendaRetorno()
            Else
                'Então Pedido não enviado a SEFAZ gravar no controle'
                Call GravaPedidoRejeitado()
                log(Now & " Grava Pedido: " & NumPedido & " Rejeitado no Banco SAT ", App_Path() & "LOGPDV.dat")
                MsgBox(Replace(PIPES(3), "RejeiÃ§Ã£o", "Rejeição").Replace("nÃ£o", "não"), MsgBoxStyle.Information, "Venda SAT")

            End If
        End If
        ' RetornoEx keeps the full reply with accents restored. Trata_Retorno_da_Venda reads it
        ' afterwards.
        RetornoEx = Replace(Marshal.PtrToStringAnsi(Retorno), "validaÃ§Ã£o", "Validação").Replace("conteÃºdo", "conteúdo").Replace("comunicaÃ§Ã£o", "comunicação")
    End Sub
    ''' <summary>
    ''' Records an approved sale in PedidosSAT. nCFe is read from the first nCFe element of the
    ''' returned Base64 XML. A row for the order with flag 1 is updated to flag 0 with the new
    ''' message, key, number and amount. With no row, or with any other flag, a new row is inserted
    ''' with the next Contador.
    ''' </summary>
    Public Sub GravaPedidoAprovado()
        Dim IdCupom As String = ""

        PIPES(3) = Replace(PIPES(3), "conteÃºdo", "conteúdo")
        Dim nCFe As Integer = CInt(XDocument.Parse(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(PIPES(6))).ToString()).Descendants("nCFe").Value)
        Dim VendaBruta As String = PIPES(9)
        Sql = "Select pedido,flag from PedidosSAT where Pedido = ?"
        Try
            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
            If ConexaoSAT.State = 0 Then ConexaoSAT.Open()
            cmd = New OleDbCommand(Sql, ConexaoSAT)
            cmd.Parameters.AddWithValue("@pedido", NumPedido)
            MyDR = cmd.ExecuteReader
            If MyDR.Read = True Then
                ' The update changes rows for this order whose flag is not 2, and then returns
                ' without inserting a row.
                If Trim(MyDR("flag")) = "1" Then ''então atualizar
                    ' The date and time are embedded as text, dd/MM/yyyy and TimeOfDay. The ?
                    ' markers are bound by position, so the parameters must keep the order motive,
                    ' key, amount, order.
                    Sql = "update PedidosSAT set Data = '" & Format(Date.Today, "dd/MM/yyyy") & "', Hora = '" & TimeOfDay & "',"
                    Sql = Sql & " Flag = '0', Motivo = ?, Chave = ?, nCFe= " & nCFe & ", Valor = ? "
                    Sql = Sql & " where Pedido = ? and Flag <> '2'"
                    cmd = New OleDbCommand(Sql, ConexaoSAT)
                    cmd.Parameters.AddWithValue("@motivo", PIPES(3))
                    cmd.Parameters.AddWithValue("@chave", PIPES(8))
                    cmd.Parameters.AddWithValue("@valor", Val(VendaBruta))
                    cmd.Parameters.AddWithValue("@pedido", NumPedido)
                    cmd.ExecuteNonQuery()
                    Exit Sub
                End If

            End If
        Catch ex As Exception
            MsgBox("Erro Gravando Pedido Aprovado " & ex.Message)
            ' On a failed lookup the method leaves before inserting, so no second row is created
            ' from uncertain state.
            Exit Sub
        Finally
            If ConexaoSAT.State = ConnectionState.Open Then ConexaoSAT.Close()
            MyDR.Close()
        End Try

        '----------Criando controle de sequencias

        Sql = "select max(Contador) as Contador from PedidosSAT"
        Try
            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
            If ConexaoSAT.State = 0 Then ConexaoSAT.Open()
            cmd = New OleDbCommand(Sql, ConexaoSAT)
            MyDR = cmd.ExecuteReader
            If MyDR.Read = True Then
                If IsDBNull(MyDR("Contador")) = True Then
                    IdCupom = 1
                Else
                    IdCupom = MyDR("Contador") + 1
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If ConexaoSAT.State = ConnectionState.Open Then ConexaoSAT.Close()
            MyDR.Close()
        End Try


        Sql = "insert into PedidosSAT(Pedido, Contador, Data,Hora, Flag, Motivo, Chave, nCFe, Valor)"
        Sql = Sql & " Values(?," & IdCupom & ", '" & Format(Date.Today, "dd/MM/yyyy") & "','" & TimeOfDay & "', "
        Sql = Sql & " '0',?,?," & nCFe & ",?)"

        Try
            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
            If ConexaoSAT.State = 0 Then ConexaoSAT.Open()
            cmd = New OleDbCommand(Sql, ConexaoSAT)
            cmd.Parameters.AddWithValue("@pedido", NumPedido)
            ' The message is cut to its first 19 characters before being stored in Motivo.
            cmd.Parameters.AddWithValue("@motivo", Mid(PIPES(3), 1, 19))
            cmd.Parameters.AddWithValue("@chave", PIPES(8))
            cmd.Parameters.AddWithValue("@valor", Val(VendaBruta))
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message)

        Finally
            If ConexaoSAT.State = ConnectionState.Open Then ConexaoSAT.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Archives the device's returned CF-e as CFe&lt;key&gt;.xml under SAT\Autorizadas\MM-yyyy. For
    ''' example, month 3 gives a folder name starting with "03-". CreateText replaces an existing
    ''' file with the same name.
    ''' </summary>
    Public Sub GeraXMLVendaRetorno()
        If Not IO.Directory.Exists(PastaSistema & "SAT/Autorizadas/" & Format(Today.Month, "#00") & "-" & Today.Year) Then
            IO.Directory.CreateDirectory(PastaSistema & "SAT/Autorizadas/" & Format(Today.Month, "#00") & "-" & Today.Year)
        End If

        objLogFile = IO.File.CreateText(PastaSistema & "SAT\Autorizadas\" & Format(Today.Month, "#00") & "-" & Today.Year & "\CFe" & PIPES(8) & ".xml")
        XML = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(PIPES(6))).ToString()
        objLogFile.WriteLine(XML)

        objLogFile.Flush()   ' Updates the buffer
        objLogFile.Close()  ' Closes the text

    End Sub
    ''' <summary>
    ''' Records a rejected or failed sale with flag 1 and the order total from PedidoTotais. When
    ''' the order already has a row, that row is updated and the method returns. Otherwise the same
    ''' open connection is reused to compute the next Contador and insert a new row.
    ''' </summary>
    Public Sub GravaPedidoRejeitado()
        Dim IdCupom As String = ""
        PIPES(3) = Replace(PIPES(3), "validaÃ§Ã£o", "Validação").Replace("conteÃºdo", "conteúdo")
        Dim VendaBruta As String = PedidoTotais.valor

        Try
            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
            If ConexaoSAT.State = 0 Then ConexaoSAT.Open()

            Sql = "Select pedido from PedidosSAT where Pedido = ?"
            cmd = New OleDbCommand(Sql, ConexaoSAT)
            cmd.Parameters.AddWithValue("@pedido", NumPedido)
            MyDR = cmd.ExecuteReader
            If MyDR.Read = True Then
                Sql = "update PedidosSAT set Data = '" & Format(Date.Today, "dd/MM/yyyy") & "', Flag = '1', Motivo = ?,Valor = ? "
                Sql = Sql & " where Pedido = ?"
                cmd = New OleDbCommand(Sql, ConexaoSAT)
                cmd.Parameters.AddWithValue("@motivo", PIPES(3))
                cmd.Parameters.AddWithValue("@valor", VendaBruta)
                cmd.Parameters.AddWithValue("@pedido", NumPedido)
                cmd.ExecuteNonQuery()
                ' This Try has no Finally, so the reader and the connection are closed here before
                ' the early exit.
                MyDR.Close()
                ConexaoSAT.Close()
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
            ' Any error in the lookup or the update closes the connection and exits before a new
            ' row is inserted.
            If ConexaoSAT IsNot Nothing AndAlso ConexaoSAT.State = ConnectionState.Open Then ConexaoSAT.Close()
            Exit Sub
        End Try
        '--------------------------------------------------------------------------------------------
        '----------Criando controle de sequencias
        '--------------------------------------------------------------------------------------------
        Sql = "select max(Contador) as Contador from PedidosSAT"

        Try
            cmd = New OleDbCommand(Sql, ConexaoSAT)
            MyDR = cmd.ExecuteReader
            If MyDR.Read = True Then
                If IsDBNull(MyDR("Contador")) = True Then
                    IdCupom = 1
                Else
                    IdCupom = MyDR("Contador") + 1
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
        '--------------------------------------------------------------------------------------------

        Sql = "insert into PedidosSAT(Pedido, Contador, Data, Flag, Motivo,Valor)"
        Sql = Sql & " Values(?," & IdCupom & ", '" & Format(Date.Today, "dd/MM/yyyy") & "', '1',?,?)"

        Try
            cmd = New OleDbCommand(Sql, ConexaoSAT)
            cmd.Parameters.AddWithValue("@pedido", NumPedido)
            ' A new row's Motivo holds the result code and the message joined by " - ".
            cmd.Parameters.AddWithValue("@motivo", PIPES(2) & " - " & PIPES(3))
            cmd.Parameters.AddWithValue("@valor", VendaBruta)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If ConexaoSAT.State = ConnectionState.Open Then ConexaoSAT.Close()
        End Try
    End Sub
#End Region
#Region "Trata Retorno da Sequencia do SAT"
    ''' <summary>
    ''' Shows the device reply on the explorer screen and appends it, with the order number, to
    ''' logRetornoSAT.dat. On approval every field from 0 to 10 except field 6, the Base64 XML, is
    ''' shown. On a coded rejection the whole text is shown with accents restored. A reply with
    ''' seven fields or fewer shows field 3 followed by a request to contact support.
    ''' </summary>
    Public Sub Trata_Retorno_da_Venda()
        ''RETORNAR A TELA DO RETORNO DO SAT'AO INIVES QUE COM OS DADOS DO PDV

        Dim Pipe() As String
        Pipe = Split(RetornoEx, "|")
        If Pipe.Length > 7 Then
            If Pipe(2) = "0000" Then
                frmSATExplore.rtxtRetorno.Text = Pipe(0) & "|" & Pipe(1) & "|" & Pipe(2) & "|" & Pipe(3) & "|" & Pipe(4) & "|" & Pipe(5) & "|" & Pipe(7) & "|" & Pipe(8) & "|" & Pipe(9) & "|" & Pipe(10) & vbCrLf
                frmSATExplore.rtxtRetorno.Text = Replace(frmSATExplore.rtxtRetorno.Text, "conteÃºdo", "")
                log(Now & Space(1) & frmSATExplore.rtxtRetorno.Text & " - " & NumPedido, App_Path() & "logRetornoSAT.dat")
            Else
                frmSATExplore.rtxtRetorno.Text = Replace(RetornoEx, "RejeiÃ§Ã£o", "Rejeição").Replace("nÃ£o", "não")
                log(Now & Space(1) & frmSATExplore.rtxtRetorno.Text & " - " & NumPedido, App_Path() & "logRetornoSAT.dat")
            End If
        Else
            ''Aqui provavelmente Erro
            frmSATExplore.rtxtRetorno.Text = Pipe(3) & " Por favor, Entrar em Contato Com o Suporte."
            log(Now & Space(1) & frmSATExplore.rtxtRetorno.Text & " - " & NumPedido, App_Path() & "logRetornoSAT.dat")
        End If
    End Sub
#End Region
End Class
End Namespace
