Imports Pdv.Model.OEmpresa
Imports System.Net.Mail
Namespace Pdv
Partial Public Class NFCe_Gerenciador
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Generates an NFC-e (model 65) for one order in a fixed sequence. It validates the customer
    ''' and address and obtains the note number. It deletes any earlier fatura and itensnota rows
    ''' for that number, then apportions order discounts and computes ICMS, PIS/COFINS, IBS/CBS and
    ''' the tax estimate per item. It writes one itensnota row per item, then the fatura header, and
    ''' links the order to the note. Only after that does it build the ini file and send the note
    ''' for processing. Every failure before the order update shows a message and leaves the
    ''' routine.
    ''' </summary>
    Public Sub Gerar_NFCe(ByVal NumPedido As String, ByVal cpf As String)
        MeuLog.log(String.Format(Now & " - PDV - gerando NFC-e do pedido: " & NumPedido), App_Path() & "LOGPDV.dat")

        ' A zero or non-numeric company code falls back to CodEmpresa. Empresa must be loaded here
        ' because the discount rounding further down reads Empresa.m.
        If Val(CódigoDaEmpresa) = 0 Then CódigoDaEmpresa = CodEmpresa
        Empresa = OEmpresa.ConsultarEmpresaPorCódigo(CódigoDaEmpresa)

        ' ListadePedidos(0) acts as the order header: its cliente, valor, qte, número, NumNota,
        ' vendedor and SeuPedido feed the fatura. Indexes 1 and up are the product and discount
        ' lines.
        ListadePedidos = opedido.ConsultarPedido(NumPedido)
        If ListadePedidos Is Nothing Then
            MsgBox("Pedido Não Localizado.", MsgBoxStyle.Information)
            Exit Sub
        End If
        Cliente = Ocliente.ConsultarClientePorCódigo(ListadePedidos(0).cliente)
        If Cliente Is Nothing Then
            MsgBox("Verificar Cadastro do Cliente: " & ListadePedidos(0).cliente, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Legal-entity customers (Pessoa "J") with a nonzero code must have address 1 with a
        ' non-blank street. Otherwise generation stops before anything is deleted or written.
        If ListadePedidos(0).cliente > 0 And Cliente.Pessoa.ToUpper = "J" Then
            Endereço = Oendereço.ConsultarEndereçoPorCódigo(ListadePedidos(0).cliente, 1)
            If Endereço Is Nothing Then
                MsgBox("Pessoa Jurídica: necessário endereço completo, verificar. ", MsgBoxStyle.Critical)
                Exit Sub
            Else
                If Endereço.Rua.Trim = "" Then
                    MsgBox("Pessoa Jurídica: necessário endereço completo, verificar. ", MsgBoxStyle.Critical)
                    Exit Sub
                End If
            End If
        End If

        ' Address 1 is fetched again for every customer, because Endereço.Estado, Cidade and CEP
        ' go into the fatura insert. A missing address stops generation even for individuals.
        Endereço = Oendereço.ConsultarEndereçoPorCódigo(ListadePedidos(0).cliente, 1)
        If Endereço Is Nothing Then
            MsgBox("Verificar Endereço do Cliente: " & ListadePedidos(0).cliente, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' A blank state is stored as "SP" on the in-memory address only, so the fatura Estado
        ' column never ends up blank.
        If Endereço.Estado.Trim = "" Then
            Endereço.Estado = "SP"
        End If


        ' Modelo "65" makes the deletes and the fatura insert use natureza 'NFC-e' instead of
        ' 'NF-e'. tipo "2" is written into each itensnota row and matches the tipo filter of the
        ' item delete.
        Modelo = "65"
        tipo = "2"

        ' The CPF is filled from the customer's CgcCpf, with punctuation stripped, only when the
        ' caller has not already set ws_cpf.
        If ws_cpf.Trim = "" Then
            ws_cpf = EliminaPontoseBarras(Cliente.CgcCpf)
        End If

        ' ws_erro is cleared first, so only VerificarUltimaNota can set it before the check below.
        ' A value of 1 ends generation with no message from this routine.
        ws_erro = 0
        Call VerificarUltimaNota()

        If ws_erro = "1" Then
            Exit Sub
        End If

        txtMensagens.Text = txtMensagens.Text & " - NFC-e gerada: " & ws_nota & vbNewLine

        ' If the order already carries a note number, that number replaces ws_nota. When its
        ' fatura has status "100", the user may reprint the DANFE by key and stop. Any other
        ' answer regenerates the note under the same number.
        If ListadePedidos(0).NumNota.Trim <> "" Then
            ws_nota = ListadePedidos(0).NumNota
            Fatura = oFatura.ConsultarFaturaPorNúmero(ws_nota)
            If Not Fatura Is Nothing AndAlso Fatura.Status = "100" Then
                Dim msg2 = MsgBox("Atenção, Já existe NFC-e para este pedido, deseja reimprimir ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                If msg2 = MsgBoxResult.Yes Then
                    Call ImprimirDanfeACBR(Fatura.Chave)
                    Exit Sub
                End If
            End If
        End If

        txtMensagens.Text = txtMensagens.Text & " - NFC-e gerada: " & ws_nota & vbNewLine

        ' Old fatura rows for this number are deleted before the new insert, so regenerating does
        ' not duplicate the header. Access needs the "delete *" form, while the SQL branch uses
        ' plain "delete". The natureza filter keeps an NF-e with the same number untouched.
        Conexao = New OleDb.OleDbConnection(ConnectionString)
        Try
            Conexao = New OleDb.OleDbConnection(ConnectionString)
            If TipoBcoDados = "SQL" Then
                If Modelo = "65" Then
                    MySql = "  delete  from fatura  where  Número ='" & ws_nota & "' and natureza ='NFC-e' "
                Else
                    MySql = "  delete  from fatura  where  Número ='" & ws_nota & "' and natureza <>'NFC-e' "
                End If
            Else 'ACCESS ou SQL Local
                If Modelo = "65" Then
                    MySql = "  delete * from fatura  where  Número ='" & ws_nota & "' and natureza ='NFC-e' "
                Else
                    MySql = "  delete * from fatura  where  Número ='" & ws_nota & "' and natureza <>'NFC-e' "
                End If
            End If
            cmd = New OleDb.OleDbCommand(MySql, Conexao)
            cmd.Connection.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ' A failed cleanup aborts before any item or fatura row is written.
            MsgBox("Erro Limpando fatura. " & Err.Description)
            Exit Sub
        Finally
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try

        ' Old item rows for the note are deleted by number and tipo '2' (for model 65). Re-running
        ' generation therefore replaces the items instead of appending to them.
        Conexao = New OleDb.OleDbConnection(ConnectionString)
        Try
            Conexao = New OleDb.OleDbConnection(ConnectionString)
            If TipoBcoDados = "SQL" Then
                If Modelo = "65" Then
                    MySql = "  delete  from itensnota  where  NúmeroDaNota ='" & ws_nota & "' and tipo ='2' "
                Else
                    MySql = "  delete  from itensnota  where  NúmeroDaNota ='" & ws_nota & "' and tipo ='1' "
                End If
            Else 'ACCESS 
                If Modelo = "65" Then
                    MySql = "  delete * from itensnota  where  NúmeroDaNota ='" & ws_nota & "' and tipo ='2' "
                Else
                    MySql = "  delete * from itensnota  where  NúmeroDaNota ='" & ws_nota & "' and tipo ='1' "
                End If
            End If
            cmd = New OleDb.OleDbCommand(MySql, Conexao)
            cmd.Connection.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Erro Limpando Itens da Nota. " & Err.Description)
            Exit Sub
        Finally
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try

        ' These totals and per-item values live outside this routine and keep their values between
        ' calls. They are zeroed here so a second note does not inherit the previous note's sums.
        ws_DescontoTotal = 0
        ws_SomatorioDescontos = 0
        BasePISCofins = 0
        TotalBasePisCofins = 0
        ws_TotalPis = 0
        ws_TotalCofins = 0
        PercPis = 0
        PerCofins = 0
        VrPis = 0
        VrCofins = 0
        BaseIcms = 0
        ws_TotalBaseICMS = 0
        VrIcms = 0
        ws_TotalICMS = 0
        lançam = 0
        vIBSCBSTotal = 0
        vCBSTotal = 0
        vIBSUFTotal = 0
        vIBSMunTotal = 0
        vBCItens = 0

        ' First pass over the lines, skipping the header. A line whose valor times qte is negative
        ' adds its absolute value to the discount total. A non-negative line whose description
        ' contains DESCONTO adds its value as it is. Example: a line of -10.00 × 1 adds 10.00.
        ' lançam counts the DESCONTO lines for the last-item adjustment below.
        For I = 1 To ListadePedidos.Count - 1
            If ListadePedidos(I).valor * ListadePedidos(I).qte < 0 Then
                ws_DescontoTotal = ws_DescontoTotal + (ListadePedidos(I).valor * ListadePedidos(I).qte * -1)
            ElseIf ListadePedidos(I).Descrição.Trim.ToUpper.Contains("DESCONTO") Then
                ws_DescontoTotal = ws_DescontoTotal + (ListadePedidos(I).valor * ListadePedidos(I).qte * 1)
            End If
            If ListadePedidos(I).Descrição.Trim.ToUpper.Contains("DESCONTO") Then
                lançam = lançam + 1
            End If
        Next

        Contador = 0

        ' Second pass writes the items. Contador counts every line, including skipped discount
        ' lines, so its value is a line position rather than a count of written items. Discount
        ' lines and lines with no product record produce no itensnota row.
        For i = 1 To ListadePedidos.Count - 1
            Contador = Contador + 1
            If ListadePedidos(i).Descrição.ToUpper.Contains("DESCONTO") Or ListadePedidos(i).valor * ListadePedidos(i).qte < 0 Then
                Continue For
            End If
            Produto = Oprodutos.ConsultarProdutoPorCódigo(ListadePedidos(i).produto)
            If Produto Is Nothing Then
                MsgBox("Produto não encontrado: " & ListadePedidos(i).produto)
                Continue For
            End If

            ' Tax rules are looked up by natureza "SAT", the customer's Pessoa and the product's
            ' SitTributária. A missing rule stops generation. Item rows already inserted for
            ' earlier lines remain, and no fatura is written.
            Regras = ORegras.ConsultarRegrasPorNatureza("SAT", Cliente.Pessoa, Produto.SitTributária)

            If Regras Is Nothing Then
                txtMensagens.Text = txtMensagens.Text & " - Regras não encontradas para" & " NFC-e" & " - Pessoa: " & Cliente.Pessoa & " - CST: " & Produto.SitTributária
                MsgBox("Regras não encontradas para" & " NFC-e" & " - Pessoa: " & Cliente.Pessoa & " - CST: " & Produto.SitTributária)
                Me.Refresh()
                ws_Regras = False
                Exit Sub
            End If
            ws_Regras = True


            ' Duplicate rules only raise a warning. All later calculations use Regras(0).
            If Regras.Count > 1 Then
                MsgBox("Atenção! Existem regras em duplicidade para NFC-e.", MsgBoxStyle.Critical)
            End If

            ' The first character of the product's SitTributária selects the rate for the tax
            ' estimate: 0, 3, 4 and 5 use Tributo; 1, 2, 6 and 7 use TributoST. Example: Tributo
            ' 13.45 on a 100.00 line gives 13.45. The per-item value goes into the imposto column,
            ' and the running total goes into vTottrib.
            Dim teste As String = Mid(Produto.SitTributária, 1, 1)
            Ws_impostoIBPT = 0

            Select Case teste
                Case "0", "3", "4", "5"
                    If Produto.Tributo > 0 Then
                        Ws_impostoIBPT = Format((Produto.Tributo * (ListadePedidos(i).valor * ListadePedidos(i).qte)) / 100, "0.00")
                        Ws_TotalimpostoIBPT = Ws_TotalimpostoIBPT + Ws_impostoIBPT
                    End If

                Case "1", "2", "6", "7"
                    If Produto.TributoST > 0 Then
                        Ws_impostoIBPT = Format((Produto.TributoST * (ListadePedidos(i).valor * ListadePedidos(i).qte)) / 100, "0.00")
                        Ws_TotalimpostoIBPT = Ws_TotalimpostoIBPT + Ws_impostoIBPT
                    End If
                Case Else
                    Ws_impostoIBPT = 0
            End Select

            ' The line total before discount. It is the base for the discount share and, when
            ' DescontoBaseICMS is not "S", for ICMS and IBS/CBS.
            ws_TotItem = ListadePedidos(i).valor * ListadePedidos(i).qte

            ' The discount is spread in proportion to each line's share of the gross total, which
            ' is the header valor plus the discount. Example: header 90.00 and discount 10.00 give
            ' a gross of 100.00. A 60.00 line is 60.00% of that and takes 6.00, and a 40.00 line
            ' takes 4.00. Both percentage and share are rounded to 2 decimals.
            If ws_DescontoTotal > 0 Then
                ws_PercRateioDesconto = FormatNumber(((ws_TotItem / (ListadePedidos(0).valor + ws_DescontoTotal)) * 100), 2)

                ws_DescontoRateado = FormatNumber(((ws_DescontoTotal * ws_PercRateioDesconto) / 100), 2)
                ws_SomatorioDescontos = ws_SomatorioDescontos + ws_DescontoRateado

                ' If rounding pushes the running sum past the discount total, this line's share is
                ' cut by the excess, but never below zero. The sum of shares therefore does not
                ' keep growing past the total.
                If ws_SomatorioDescontos > ws_DescontoTotal Then
                    ws_DescontoRateado = ws_DescontoRateado - (ws_SomatorioDescontos - ws_DescontoTotal)
                    If ws_DescontoRateado < 0 Then ws_DescontoRateado = 0
                Else
                    ' When Empresa.m contains the checked text, the line whose position Contador
                    ' equals the line count minus the header and DESCONTO lines absorbs the whole
                    ' remaining gap. This lands on the last product line when discount lines come
                    ' last.
                    If Empresa.m.ToUpper.Contains("FORMOSA") Then
                        If Contador = ListadePedidos.Count - (lançam + 1) Then
                            If ws_DescontoTotal > ws_SomatorioDescontos Then
                                ws_DescontoRateado = ws_DescontoRateado + (ws_DescontoTotal - ws_SomatorioDescontos)
                            Else
                                ws_DescontoRateado = ws_DescontoRateado - (ws_DescontoTotal - ws_SomatorioDescontos)
                            End If
                        End If
                    Else
                        ' Otherwise only a leftover of exactly 0.01 or 0.02 is added to the
                        ' current line. Example: three lines of 33.33, 33.33 and 33.34 with a
                        ' 10.00 discount each get 3.33. After the third line the gap is 0.01, so
                        ' that line gets 3.34. The running sum is not updated with this addition.
                        If ws_DescontoTotal - ws_SomatorioDescontos = 0.01 Then
                            ws_DescontoRateado = ws_DescontoRateado + 0.01
                        ElseIf ws_DescontoTotal - ws_SomatorioDescontos = 0.02 Then
                            ws_DescontoRateado = ws_DescontoRateado + 0.02
                        End If
                    End If
                End If
            Else
                ws_DescontoRateado = 0
            End If

            If ws_Regras = True Then
                ' ICMS is computed only when the PDV ini key CalcularIcms is "S". DescontoBaseICMS
                ' "S" takes this line's discount share out of the ICMS base.
                If Fu_le_Meuini("PDV", "CalcularIcms", 3).Trim.ToUpper = "S" Then
                    If Fu_le_Meuini("PDV", "DescontoBaseICMS", 3).Trim.ToUpper = "S" Then
                        BaseIcms = ws_TotItem - ws_DescontoRateado
                    Else
                        BaseIcms = ws_TotItem
                    End If

                    If BaseIcms > 0 Then
                        ' The ICMS rate comes from the rule's sitTributariaNfe: "041" gives 0%,
                        ' and every other code, "200" included, gives 18%. Example: a 100.00 line
                        ' with a 6.00 share and DescontoBaseICMS "S" has base 94.00 and ICMS
                        ' 16.92.
                        Select Case Regras(0).sitTributariaNfe
                            Case "200"
                                ws_percIcms = 18
                            Case "041"
                                ws_percIcms = 0
                            Case Else
                                ws_percIcms = 18
                        End Select
                        If Fu_le_Meuini("PDV", "DescontoBaseICMS", 3).Trim.ToUpper = "S" Then
                            VrIcms = FormatNumber((((ws_TotItem - ws_DescontoRateado) * ws_percIcms) / 100), 2)
                        Else
                            VrIcms = FormatNumber(((ws_TotItem * ws_percIcms) / 100), 2)
                        End If

                        ws_linha = ws_linha + "pICMS =" & ws_percIcms & vbNewLine
                        ws_linha = ws_linha + "vBC =" & BaseIcms & vbNewLine
                        ws_linha = ws_linha + "vICMS =" & VrIcms & vbNewLine

                        ListadePedidos(i).PerIcms = ws_percIcms
                        ListadePedidos(i).ValIcms = FormatNumber(VrIcms, 2)
                        ws_TotalICMS = ws_TotalICMS + FormatNumber(VrIcms, 2)
                        ' Only lines with a nonzero rate add to the fatura's ICMS base total. A
                        ' "041" line still stores its base on the item but not in the header
                        ' total.
                        If ws_percIcms > 0 Then ws_TotalBaseICMS = ws_TotalBaseICMS + BaseIcms
                    Else
                        BaseIcms = 0
                        VrIcms = 0
                        ws_TotalICMS = ws_TotalICMS + VrIcms
                    End If
                Else
                    BaseIcms = 0
                    VrIcms = 0
                    ' With ICMS disabled, the running ICMS total is set back to zero on each line,
                    ' so the fatura receives 0 as ValorIcms.
                    ws_TotalICMS = 0
                End If

                ' PIS/COFINS apply only when the rule's pis is "S" or "1". With
                ' RetirarIcmsBasePisCofins "S" the base is the ICMS base minus the ICMS value.
                ' Otherwise it is the undiscounted line total. Example: 94.00 − 16.92 = 77.08 at
                ' 0.65% gives 0.50 PIS.
                If Regras(0).pis = "S" Or Regras(0).pis = "1" Then
                    If Fu_le_Meuini("PDV", "RetirarIcmsBasePisCofins", 3).Trim.ToUpper = "S" Then
                        BasePISCofins = BaseIcms - VrIcms
                    Else
                        BasePISCofins = ws_TotItem
                    End If

                    ' Both rates come from the Produto section of the ini, not from the product
                    ' record. Every taxed item in the note therefore uses the same PIS and COFINS
                    ' rates.
                    PercPis = FormatNumber(Fu_le_Meuini("Produto", "PIS", 10), 2)
                    PercCofins = FormatNumber(Fu_le_Meuini("Produto", "cofins", 10), 2)


                    VrPis = FormatNumber(((BasePISCofins * PercPis) / 100), 2)
                    VrCofins = FormatNumber(((BasePISCofins * PercCofins) / 100), 2)

                    ws_TotalPis = ws_TotalPis + FormatNumber(VrPis, 2)
                    ws_TotalCofins = ws_TotalCofins + FormatNumber(VrCofins, 2)
                Else
                    BasePISCofins = 0
                    PercPis = 0
                    PercCofins = 0
                    VrPis = 0
                    VrCofins = 0
                End If
            End If

            ' A blank IBS/CBS CST defaults to "000", and a blank classification defaults to
            ' "000001".
            If Produto.IBS_CST.Trim = "" Then
                IBS_CST = "000"
            Else
                IBS_CST = Produto.IBS_CST
            End If

            If Produto.IBS_cClassTrib.Trim = "" Then
                IBScClassTrib = "000001"
            Else
                IBScClassTrib = Produto.IBS_cClassTrib
            End If

            ' The municipal IBS rate and value are always zero. Zero state-IBS and CBS rates on
            ' the product fall back to 0.1 and 0.9. Example: a base of 94.00 gives vIBSUF 0.09 and
            ' vCBS 0.85, each rounded to 2 decimals.
            pIBSMun = 0
            pIBSUF = FormatNumber(Produto.IBS_aliqIBS, 2)
            pCBS = FormatNumber(Produto.IBS_aliqCBS, 2)
            If pIBSUF = 0 Then pIBSUF = 0.1D
            If pCBS = 0 Then pCBS = 0.9D

            ' The IBS/CBS base and vBCItem follow the same DescontoBaseICMS flag as ICMS. vBCItem
            ' becomes the item's Total in the SQL branch and is summed into vBCItens for the
            ' fatura.
            If Fu_le_Meuini("PDV", "DescontoBaseICMS", 3).Trim.ToUpper = "S" Then
                vBCIBSCBS = FormatNumber(ws_TotItem - ws_DescontoRateado, 2)
                vBCItem = FormatNumber(ws_TotItem - ws_DescontoRateado, 2)
            Else
                vBCIBSCBS = FormatNumber(ListadePedidos(i).valor * ListadePedidos(i).qte, 2)
                vBCItem = FormatNumber(ListadePedidos(i).valor * ListadePedidos(i).qte, 2)
            End If
            vIBSUF = FormatNumber((vBCIBSCBS * pIBSUF) / 100, 2)
            vIBSMun = vBCIBSCBS * 0
            vIBS = vIBSUF + vIBSMun
            vCBS = FormatNumber((vBCIBSCBS * pCBS) / 100, 2)

            ' This running sum excludes CBS. It is overwritten before use at the fatura insert,
            ' where the total is recomputed with CBS included.
            vIBSCBSTotal = vIBSCBSTotal + vIBSUF + vIBSMun
            vCBSTotal = vCBSTotal + vCBS
            vIBSUFTotal = vIBSUFTotal + vIBSUF
            vIBSMunTotal = vIBSMunTotal + vIBSMun
            vBCItens = vBCItens + vBCItem

            'gravar itens da nota
            MySql = "INSERT INTO itensnota ("
            ' The column list must stay aligned, one for one, with the values appended in both
            ' VALUES branches below. Adding or moving a column means editing both branches in the
            ' same position.
            MySql = MySql & " NúmeroDaNota,Código,Descrição,Qtde,Un,Unitário,Total,BaseIcms,PercIcms,ValIcms,BaseIpi,PerIpi,ValIpi,sittrib,cfop,"
            MySql = MySql & "classificação,BaseIcmsSubst,PercIcmsSubst,ValorIcmsSubst,MargemIcmsSubst,ValPis,ValCofins,RateioFrete,seq,PedidoCompra,"
            MySql = MySql & "ItemCompra,desconto,RateioDespesas,IcmsSubstTrib,Flag,ValIcmsSubst,NumPedido,PercRedIcmsSubst,PercRedBaseIcms,clafiscal,"
            MySql = MySql & "CompoeTotal,PCredSN,vCredIcmsSN,Sittribipi,cEnqipi,dificms,CEST,vBCUFDest,vICMSUFDest,pICMSInter,vICMSUFRemet,vFCPUFDest,"
            MySql = MySql & "imposto,sittributária,infadicional,lançamento,cstpis,cstcofins,tipo"
            ' FATURAMENTO NA NOTA
            MySql = MySql & ",IBSCBS_vBC, IBSCBS_CST, IBSCBS_cClassTrib, IBSUF_pIBSUF, IBSUF_vIBSUF, IBSUF_pDif, IBSUF_vDif, IBSUF_vDevTrib, IBSUF_pRedAliq, "
            MySql = MySql & "IBSUF_pAliqEfet, IBSMun_pIBSMun, IBSMun_vIBSMun, IBSMun_pDif, IBSMun_vDif, IBSMun_vDevTrib, IBSMun_pRedAliq, IBSMun_pAliqEfet,"
            MySql = MySql & "CBS_pCBS, CBS_vCBS, CBS_pDif, CBS_vDif, CBS_vDevTrib, CBS_pRedAliq, CBS_pAliqEfet, IBSCredPres_cCredPres, IBSCredPres_pCredPres,"
            MySql = MySql & "IBSCredPres_vCredPres, CBSCredPres_cCredPres, CBSCredPres_pCredPres, CBSCredPres_vCredPres, TribRegular_CSTRe, TribRegular_cClassTribReg,"
            MySql = MySql & "TribRegular_pAliqEfetRegIBSUF, TribRegular_vTribRegIBSUF, TribRegular_pAliqEfetRegIBSMun, TribRegular_vTribRegIBSMun, "
            MySql = MySql & "TribRegular_pAliqEfetRegCBS, TribRegular_vTribRegCBS)"
            ' FATURAMENTO NA NOTA
            If TipoBcoDados = "SQL" Then
                ' The SQL branch swaps the decimal comma for a dot on numeric text, because
                ' numbers are turned into strings with the current culture. Text fields have
                ' single quotes doubled.
                MySql = MySql & " VALUES('" & ws_nota & "','"
                MySql = MySql & Replace(ListadePedidos(i).produto, "'", "''") & "','"
                MySql = MySql & Replace(ListadePedidos(i).Descrição, "'", "''") & "','"
                MySql = MySql & ListadePedidos(i).qte.ToString.Replace(",", ".") & "','"
                MySql = MySql & "UN','"
                MySql = MySql & ListadePedidos(i).valor.ToString.Replace(",", ".") & "','"
                MySql = MySql & vBCItem.ToString.Replace(",", ".") & "','"
                MySql = MySql & BaseIcms.ToString.Replace(",", ".") & "','"
                MySql = MySql & ws_percIcms.ToString.Replace(",", ".") & "','"
                MySql = MySql & VrIcms.ToString.Replace(",", ".") & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                ' Regras has already been checked as non-null above, so the rule's
                ' sitTributariaNfe and cfop are what gets written. The "000"/"5102" branch would
                ' apply only if that check were removed.
                If Regras Is Nothing Then
                    MySql = MySql & "000" & "','"
                    MySql = MySql & "5102" & "','"
                Else
                    MySql = MySql & Regras(0).sitTributariaNfe & "','"
                    MySql = MySql & Regras(0).cfop & "','"
                End If
                MySql = MySql & Replace(Produto.NCM, "'", "''") & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & VrPis.ToString.Replace(",", ".") & "','"
                MySql = MySql & VrCofins.ToString.Replace(",", ".") & "','"
                MySql = MySql & 0 & "',"
                ' The loop index i is written both as seq and as lançamento. Skipped discount
                ' lines leave gaps in the numbering.
                MySql = MySql & i & ",'"
                MySql = MySql & Replace(ListadePedidos(i).SeuPedido, "'", "''") & "',' ','"
                MySql = MySql & ws_DescontoRateado.ToString.Replace(",", ".")
                MySql = MySql & "','0'"
                MySql = MySql & ",'"
                MySql = MySql & "0','"
                MySql = MySql & "0','"
                MySql = MySql & 0 & "','"
                ' NumPedido takes the header's order number, which ties every item row to the
                ' order.
                MySql = MySql & ListadePedidos(0).número & "','"
                MySql = MySql & "0','"
                MySql = MySql & "0','"
                MySql = MySql & Replace(Produto.NCM, "'", "''") & "','"
                MySql = MySql & "S','"
                MySql = MySql & "0',"
                MySql = MySql & "'0',"
                MySql = MySql & "'99',"
                MySql = MySql & "' ',"
                MySql = MySql & "'" & 0 & "',"
                MySql = MySql & "'" & Replace(Produto.Cest, "'", "''") & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & Ws_impostoIBPT.ToString.Replace(",", ".") & "','"
                MySql = MySql & Regras(0).sitTributariaNfe & "','"
                MySql = MySql & " ',"
                MySql = MySql & i & ",'"
                MySql = MySql & Regras(0).tipoPis & "','"
                MySql = MySql & Regras(0).tipoCofins & "','" & tipo & "'"
                ' FATURAMENTO NA NOTA
                MySql = MySql & ",'" & FormatNumber(vBCItem, 2).Replace(".", "").Replace(",", ".") & "'"
                MySql = MySql & ",'" & Replace(IBS_CST, "'", "''") & "'"
                MySql = MySql & ",'" & Replace(IBScClassTrib, "'", "''") & "'"
                MySql = MySql & ",'" & pIBSUF.ToString.Replace(",", ".") & "'"
                MySql = MySql & ",'" & vIBSUF.ToString.Replace(",", ".") & "'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'" & vIBSMun.ToString.Replace(",", ".") & "'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'" & pCBS.ToString.Replace(",", ".") & "'"
                MySql = MySql & ",'" & vCBS.ToString.Replace(",", ".") & "'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                ' FATURAMENTO NA NOTA
                MySql = MySql & ")"
            Else 'Access
                ' The Access branch concatenates values with the current culture's formatting,
                ' with no separator swap. Its Total column is valor times qte, which is
                ' undiscounted, whereas the SQL branch writes vBCItem.
                MySql = MySql & " VALUES('" & ws_nota & "','"
                MySql = MySql & Replace(ListadePedidos(i).produto, "'", "''") & "','"
                MySql = MySql & Replace(ListadePedidos(i).Descrição, "'", "''") & "','"
                MySql = MySql & ListadePedidos(i).qte & "','"
                MySql = MySql & "UN','"
                MySql = MySql & ListadePedidos(i).valor & "','"
                MySql = MySql & ListadePedidos(i).valor * ListadePedidos(i).qte & "','"
                MySql = MySql & BaseIcms & "','"
                MySql = MySql & ws_percIcms & "','"
                MySql = MySql & VrIcms & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                If Regras Is Nothing Then
                    MySql = MySql & "000" & "','"
                    MySql = MySql & "5102" & "','"
                Else
                    MySql = MySql & Regras(0).sitTributariaNfe & "','"
                    MySql = MySql & Regras(0).cfop & "','"
                End If
                MySql = MySql & Replace(Produto.NCM, "'", "''") & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & VrPis & "','"
                MySql = MySql & VrCofins & "','"
                MySql = MySql & 0 & "',"
                MySql = MySql & i & ",'"
                MySql = MySql & Replace(ListadePedidos(i).SeuPedido, "'", "''") & "',' ','"
                If TipoBcoDados = "SQL" Then
                    MySql = MySql & ws_DescontoRateado.ToString.Replace(",", ".")
                Else
                    MySql = MySql & ws_DescontoRateado
                End If
                MySql = MySql & "','0'"
                MySql = MySql & ",'"
                MySql = MySql & "0','"
                MySql = MySql & "0','"
                MySql = MySql & 0 & "','"
                MySql = MySql & ListadePedidos(0).número & "','"
                MySql = MySql & "0','"
                MySql = MySql & "0','"
                MySql = MySql & Replace(Produto.NCM, "'", "''") & "','"
                MySql = MySql & "S','"
                MySql = MySql & "0',"
                MySql = MySql & "'0',"
                MySql = MySql & "'99',"
                MySql = MySql & "' ',"
                MySql = MySql & "'" & 0 & "',"
                MySql = MySql & "'" & Replace(Produto.Cest, "'", "''") & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & 0 & "','"
                MySql = MySql & Ws_impostoIBPT & "','"
                MySql = MySql & Regras(0).sitTributariaNfe & "','"
                MySql = MySql & " ',"
                MySql = MySql & i & ",'"
                MySql = MySql & Regras(0).tipoPis & "','"
                MySql = MySql & Regras(0).tipoCofins & "','" & tipo & "'"
                ' FATURAMENTO NA NOTA
                MySql = MySql & ",'" & FormatNumber(vBCItem, 2) & "'"
                MySql = MySql & ",'" & Replace(IBS_CST, "'", "''") & "'"
                MySql = MySql & ",'" & Replace(IBScClassTrib, "'", "''") & "'"
                MySql = MySql & ",'" & pIBSUF & "'"
                MySql = MySql & ",'" & vIBSUF & "'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'" & vIBSMun & "'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'" & pCBS & "'"
                MySql = MySql & ",'" & vCBS & "'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                MySql = MySql & ",'0'"
                ' FATURAMENTO NA NOTA
                MySql = MySql & ")"
            End If

            ' Each item insert reuses the connection from the item cleanup, reopening it if it is
            ' closed and closing it afterwards. An insert failure aborts the note after earlier
            ' items were already written and before the fatura.
            Try
                cmd = New OleDb.OleDbCommand(MySql, Conexao)
                If Conexao.State = ConnectionState.Closed Then Conexao.Open()

                cmd.ExecuteNonQuery()
                txtMensagens.Text = txtMensagens.Text & " - Criando itens da nota..." & vbNewLine
                Me.Show()
            Catch ex As Exception
                MsgBox("Erro Inserindo Itens da Nota: " & Err.Description)
                Exit Sub
            Finally
                If Conexao.State = ConnectionState.Open Then Conexao.Close()
            End Try
        Next

        ' The connection is opened before the statement is built. The Finally after the insert
        ' closes it whether or not the insert succeeds.
        Conexao = New OleDb.OleDbConnection(ConnectionString)
        If Conexao.State = ConnectionState.Closed Then Conexao.Open()
        'Fatura
        MySql = " insert into Fatura (Número,Controle,Emissão,Saída,Cliente,Transportadora,Estado,Natureza,Quantidade,BaseIcms,ValorIcms,"
        MySql = MySql & " BaseSubst,IcmSubst,TotalProdutos,Frete,Seguro,Despesa,BaseIpi,ValorIpi,IcmsIsento,IcmsOutras,IpiIsento,IpiOutras,"
        MySql = MySql & " TotalNota,Obs,Flag,pedido,vendedor,Endereço,Bairro,Cidade,Cep,Fone,serviços,tipo,tipofrete,qtevolume,espécievolume,"
        MySql = MySql & "marcavolume,númerovolume,pesobruto ,desconto,condição,TranspPlaca,formapagto,sinal,saldo,dificms,vBCUFDest,pFCPUFDest,"
        MySql = MySql & "pICMSInter,pDifAliqICMS,pICMSInterPart,vFCPUFDest,vICMSTotalUFDest,vICMSUFDest,vICMSUFRemet,consumidorfinal,compradorpresente,"
        MySql = MySql & "seupedido,pesoliquido,chave,impresso,email,vTottrib,finalidade,modelo,FormaDePagamento,cpf,boleto, "

        ' FATURAMENTO NA NOTA
        MySql = MySql & "IBSCBS_vNFTot, IBSCBS_ISTot_vIS, IBSCBS_vBCIBSCBS, IBS_vIBS, IBS_vCredPres, IBS_vCredPresCondSus, IBSUFTot_vDif, IBSUFTot_vDevTrib,"
        MySql = MySql & "IBSUFTot_vIBSUF, IBSMunTot_vDif, IBSMunTot_vDevTrib, IBSMunTot_vIBSMun, CBSTot_vDif, CBSTot_vDevTrib, CBSTot_vCBS, CBSTot_vCredPres)"
        ' FATURAMENTO NA NOTA


        MySql = MySql & " values ('" & ws_nota & "','" & ws_nota & "','" & Today & "','" & FormatDateTime(Today, DateFormat.ShortDate) & "',"
        MySql = MySql & ListadePedidos(0).cliente & "," & 0 & ",'" & Replace(Trim(Endereço.Estado), "'", "''") & "','"
        If Modelo = "65" Then
            MySql = MySql & "NFC-e"
        Else
            MySql = MySql & "NF-e"
        End If
        MySql = MySql & "','" & ListadePedidos(0).qte & "','"
        ' TotalProdutos is the gross amount, the header valor plus the total discount. TotalNota,
        ' further on, is the header valor itself. Example: 90.00 net and 10.00 discount give
        ' TotalProdutos 100.00 and TotalNota 90.00.
        MySql = MySql & ws_TotalBaseICMS & "','" & ws_TotalICMS & "','" & 0 & "','" & 0 & "','"
        If TipoBcoDados = "SQL" Then
            MySql = MySql & (ListadePedidos(0).valor + ws_DescontoTotal).ToString.Replace(".", "").Replace(",", ".") & "','"
        Else
            MySql = MySql & ListadePedidos(0).valor + ws_DescontoTotal & "','"
        End If
        MySql = MySql & 0 & "','0','" & 0 & "','" & 0 & "','" & 0 & "','0','0','0','0','"
        If TipoBcoDados = "SQL" Then
            ' The cpf column and the address fields come from ImpCpfCnpj and the address, not from
            ' ws_cpf. The order's número and vendedor are written unquoted as numbers.
            MySql = MySql & ListadePedidos(0).valor.ToString.Replace(".", "").Replace(",", ".") & "','  ','0'," & ListadePedidos(0).número & "," & ListadePedidos(0).vendedor & ",' ',' ','" & Replace(Endereço.Cidade, "'", "''") & "','" & Replace(EliminaPontoseBarras(Endereço.CEP), "'", "''") & " ',' ','" & Replace(ImpCpfCnpj, "'", "''") & " ',"
        Else
            MySql = MySql & ListadePedidos(0).valor & "','  ','0'," & ListadePedidos(0).número & "," & ListadePedidos(0).vendedor & ",' ',' ','" & Replace(Endereço.Cidade, "'", "''") & "','" & Replace(EliminaPontoseBarras(Endereço.CEP), "'", "''") & " ',' ','" & Replace(ImpCpfCnpj, "'", "''") & " ',"
        End If
        MySql = MySql & "'S'"
        MySql = MySql & ",'9','" & 0 & "','"
        MySql = MySql & "  ','  ','  ','0 ','"
        MySql = MySql & ws_DescontoTotal & "','0',' ',"
        MySql = MySql & "'99','"
        MySql = MySql & FormatNumber(0, 2) & "','"
        MySql = MySql & FormatNumber(0, 2) & "','"
        MySql = MySql & 0 & "','0','0','" & 0 & "','" & 0 & "','0','0','"
        MySql = MySql & "0','0','0',"
        'vCONSUMIDORFINAL
        MySql = MySql & "1,"
        'vCOMPRADORPRESENTE
        MySql = MySql & "1"
        MySql = MySql & ",'" & Replace(ListadePedidos(0).SeuPedido, "'", "''") & "'"
        MySql = MySql & ",'" & 0 & "'" ' PESOLIQUIDO
        MySql = MySql & ",' ','0','0'"
        If TipoBcoDados = "SQL" Then
            MySql = MySql & ",'" & Ws_TotalimpostoIBPT.ToString.Replace(",", ".") & "'"
        Else
            MySql = MySql & ",'" & Ws_TotalimpostoIBPT & "'"
        End If

        MySql = MySql & ",'1"
        MySql = MySql & "','" & Modelo
        MySql = MySql & "','" & FormaPagtoNFC & "'"
        MySql = MySql & ",'" & Replace(EliminaPontoseBarras(ImpCpfCnpj), "'", "''") & "',0"
        ' FATURAMENTO NA NOTA
        vIBSCBSTotal = vCBSTotal + vIBSUFTotal + vIBSMunTotal
        If TipoBcoDados = "SQL" Then
            ' Totals on the SQL path drop the dot grouping and then turn the comma into a decimal
            ' point, so that text such as "1.234,56" is stored as 1234.56.
            MySql = MySql & ",'" & (vBCItens + vIBSCBSTotal).ToString.Replace(".", "").Replace(",", ".") & "','0','" & vBCItens.ToString.Replace(".", "").Replace(",", ".") & "','"
            MySql = MySql & vIBSUFTotal.ToString.Replace(".", "").Replace(",", ".") & "', 0, 0, 0, 0,'" & vIBSUFTotal.ToString.Replace(".", "").Replace(",", ".") & "', 0,0,'" & vIBSMunTotal.ToString.Replace(".", "").Replace(",", ".") & "', 0, 0,'"
            MySql = MySql & vCBSTotal.ToString.Replace(".", "").Replace(",", ".") & "','0'"
        Else
            MySql = MySql & ",'" & vBCItens + vIBSCBSTotal & "','0','" & vBCItens & "','"
            MySql = MySql & vIBSUFTotal & "', 0, 0, 0, 0,'" & vIBSUFTotal & "', 0,0,'" & vIBSMunTotal & "', 0, 0,'"
            MySql = MySql & vCBSTotal & "', '0'"
        End If
        MySql = MySql & ")"
        ' FATURAMENTO NA NOTA

        Try
            cmd = New OleDb.OleDbCommand(MySql, Conexao)
            cmd.ExecuteNonQuery()
            txtMensagens.Text = txtMensagens.Text & " - Fatura atualizada..." & vbNewLine
            Me.Refresh()
        Catch ex As Exception
            ' A fatura insert failure stops generation before the order is linked and before the
            ' ini is built.
            MsgBox("Erro Inserindo Fatura. " & Err.Description)
            Exit Sub
        Finally
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try

        Try
            Conexao = New OleDb.OleDbConnection(ConnectionString)
            ' Storing the note number on the order lets a later call find it through NumNota and
            ' offer a reprint. A failure here only sets ws_erro, and the ini and processing steps
            ' still run.
            MySql = "update pedidos set numnota ='" & ws_nota & "'" & " where número =" & ListadePedidos(0).número
            cmd = New OleDb.OleDbCommand(MySql, Conexao)
            cmd.Connection.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Erro durante atualização do número da nota em pedidos: " & Err.Description)
            ws_erro = 1
        Finally
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try


        ' Criar ini
        txtMensagens.Text = txtMensagens.Text & " - Gerando arquivo ini..." & vbNewLine
        ' The ini export and the processing call are reached only after the fatura insert has
        ' succeeded. Both receive the note number that all the rows above were written under.
        Call ExportaSimplesINI(ws_nota)

        txtMensagens.Text = txtMensagens.Text & " - Conectando ao sefaz..." & vbNewLine
        Call ProcessarNotaACBR(ws_nota)

    End Sub
End Class
End Namespace
