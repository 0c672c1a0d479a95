' Drives a fiscal printer through a file-based handshake to print a consumer sales coupon for the
' current order. Each step writes one command to PathEntNfe and waits for a reply file at
' PathSaiNfe. It then reads that reply and stops at the first step whose ws_ok stays False. The
' order is fixed: printer checks, open coupon, sell items, subtotal, payments, close, then read
' the COO. Order rows, payment records, ini settings and many shared ws_ fields feed the commands.
' A finished run clears the main screen and closes this form.
Imports System.Threading
Namespace Pdv
Partial Public Class FrmRecebimento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On every failing printer step the method shows a message and returns without sending any
    ''' cancel command, so the coupon is left at whatever stage the printer reached.
    ''' </summary>
    Function ImprimirECFACBR(Pedido As Integer, cpf As String)

        ' Val gives 0 for empty or non-numeric text, so company code 1 is used whenever no valid
        ' code is set.
        If Val(CódigoDaEmpresa) = 0 Then CódigoDaEmpresa = 1
        Empresa = OEmpresa.ConsultarEmpresaPorCódigo(CódigoDaEmpresa)
        ' This exit happens before the buttons and cursor are changed, so nothing needs restoring.
        If Empresa Is Nothing Then
            MsgBox("Empresa não localizada.", vbCritical)
            Exit Function
        End If
        ' The customer document comes from the module-level ws_cpf, and the customer name is
        ' always the fixed text "Consumidor".
        cCNPJCPF = ModuloGeral.ws_cpf
        cNomeCli = "Consumidor"

        Cursor = Cursors.WaitCursor
        Button3.Enabled = False
        ' Button1's current state is saved so the Finally block can put it back as it was instead
        ' of forcing it on.
        Dim Button1Habilitado As Boolean = Button1.Enabled
        Button1.Enabled = False
        ' Every Exit Function inside this Try still runs the Finally block, so buttons and cursor
        ' are restored on each failure path.
        Try

        ' Row 0 is treated as the order header: its valor is paid in full when there are no
        ' receipt records, and its desconto enters the subtotal discount. Item rows start at index
        ' 1.
        ListadePedidos = opedido.ConsultarPedidoItens(NúmeroDoPedido)
        If ListadePedidos Is Nothing Then
            MsgBox("Pedido não encontrado.", vbCritical)
            Exit Function
        End If
        If ListadePedidos(0).valor < 0 Then
            MsgBox("Valor não pode ser negativo.", vbCritical)
            Exit Function
        End If
        ws_DescontoTotal = 0
        ws_lctoDesconto.Clear()
        ws_descontoTroca = 0
        ' This pass sums the negated desconto of each item row, rounded to two decimals. It also
        ' records rows whose line total is negative. For example, qte -2 at valor 10 is recorded
        ' and adds 20 to ws_descontoTroca.
        For k As Integer = 1 To ListadePedidos.Count - 1
            ws_DescontoTotal = FormatNumber(ws_DescontoTotal + (ListadePedidos(k).desconto * -1), 2)
            If ListadePedidos(k).valor * ListadePedidos(k).qte < 0 Then ws_lctoDesconto.Add(k)
            If ListadePedidos(k).qte < 0 And ListadePedidos(k).valor > 0 Then ws_descontoTroca = ws_descontoTroca + (ListadePedidos(k).valor * (ListadePedidos(k).qte * -1))
            ' A negative price is accepted only on rows whose description is DESCONTO, compared
            ' without case.
            If ListadePedidos(k).valor < 0 And Not (ListadePedidos(k).Descrição.ToUpper = "DESCONTO") Then
                MsgBox("Cupom Fiscal não pode conter valor negativo (Troca).", vbCritical)
                Exit Function
            End If
        Next

        'exclui as trocas
        Contador = 0
        ' The indexes were collected in ascending order, and each removal shifts later rows down
        ' by one, so the count already removed is subtracted. For example, rows 2 and 5 become
        ' RemoveAt(2) and then RemoveAt(4).
        For i As Integer = 0 To ws_lctoDesconto.Count - 1
            ListadePedidos.RemoveAt(ws_lctoDesconto(i) - Contador)
            Contador = Contador + 1
        Next

        '-- testar se ecf esta ok

        ws_ok = False
        ' Handshake: LimparLog clears the reply file so the wait below only ends on a fresh reply,
        ' and MeuLog writes the command. The ws_ok check then depends on LerLog.log setting ws_ok
        ' and Xmotivo from that reply.
        ws_função = "TesteECF"
        LimparLog.logEvento(PathSaiNfe)
        MeuLog.log("ECF.ativar", PathEntNfe)
        ' Dir returns "" until the reply file exists. Each wait sleeps on the form's thread and
        ' ends after 100 tries; ws_ok then stays False.
        Contador = 0
        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
            Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then Exit Do
        Loop
        ' The reply is read even after the wait timed out. In that case nothing sets ws_ok, and
        ' the step fails with the current Xmotivo.
        LerLog.log(ws_nota, PathSaiNfe)
        If Not ws_ok Then
            MsgBox(Xmotivo, vbCritical)
            Exit Function
        End If

        LimparLog.logEvento(PathSaiNfe)
        ws_ok = False
        ws_função = "TesteECF"
        LimparLog.logEvento(PathSaiNfe)
        ' The second check asks whether a coupon can be opened and reuses the same function tag as
        ' the first check.
        MeuLog.log("ECF.TestaPodeAbrirCupom", PathEntNfe)
        Contador = 0
        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
            Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then Exit Do
        Loop
        LerLog.log(ws_nota, PathSaiNfe)
        If Not ws_ok Then
            MsgBox(Xmotivo, vbCritical)
            Exit Function
        End If

        LimparLog.logEvento(PathSaiNfe)
        ' ws_linha starts as the customer document. Only the path with no receipt records appends
        ' the vMP line to it.
        ws_linha = ws_cpf

        ws_ok = False
        ws_função = "AbreCupom"
        LimparLog.logEvento(PathSaiNfe)
        ' The document is placed between the parentheses unchanged; an empty ws_cpf sends
        ' ECF.AbreCupom().
        MeuLog.log("ECF.AbreCupom(" & ws_cpf & ")", PathEntNfe)
        Contador = 0
        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
            Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then Exit Do

        Loop
        LerLog.log(ws_nota, PathSaiNfe)
        If Not ws_ok Then
            MsgBox("erro na abertura do cupom: " & Xmotivo, vbCritical)
            Exit Function
        End If

        LimparLog.logEvento(PathSaiNfe)
        ' ws_TotalImposto collects the approximate tax that is printed with the closing message.
        ws_TotalImposto = 0

        ws_Item = 0
        ws_SomatorioDescontos = 0
        ws_DescontoRateado = 0
        Contador = 0
        ws_TotalICMS = 0


        ' For each remaining item row, the tax estimate is computed first. A row with negative
        ' quantity is then added to ws_descontoTroca, and any other row is sent to the printer as
        ' a sale.
        For k As Integer = 1 To ListadePedidos.Count - 1
            Contador = Contador + 1
            If ListadePedidos(k).valor >= 0 Then
                Produto = Oprodutos.ConsultarProdutoPorCódigo(ListadePedidos(k).produto)
                ' A missing product only shows a message. The row is still sold below but adds
                ' nothing to the tax estimate.
                If Produto Is Nothing Then
                    MsgBox("Produto não encontrado.", vbInformation)
                Else
                ws_TotItem = ListadePedidos(k).valor * ListadePedidos(k).qte
                ' The first character of SitTributária picks the branch, but each branch takes
                ' Tributo percent of the line total rounded to two decimals. For example, Tributo
                ' 18 with valor 12.50 and qte 4 gives 50 and a tax of 9.00.
                Select Case Mid(Produto.SitTributária, 1, 1)
                    Case 0    '¦ ICMS00 ¦
                        ws_imposto = FormatNumber(Produto.Tributo * ws_TotItem / 100, 2)
                    Case 1    '¦ ICMS10 ¦
                        ws_imposto = FormatNumber(Produto.Tributo * ws_TotItem / 100, 2)
                    Case Else
                        ws_imposto = FormatNumber(Produto.Tributo * ws_TotItem / 100, 2)
                End Select
                ws_TotalImposto = ws_TotalImposto + ws_imposto
                End If
            End If
            ' Rows with negative quantity are never sent as sales. Their valor times the positive
            ' quantity raises the discount sent at subtotal.
            If ListadePedidos(k).qte < 0 Then
                ws_descontoTroca = ws_descontoTroca + (ListadePedidos(k).valor * (ListadePedidos(k).qte * -1))

            Else
                ws_ok = False
                ws_função = "VendeItem"
                LimparLog.logEvento(PathSaiNfe)
                ' Decimal commas in qte and valor become dots, so 1,5 is sent as 1.5. The tax code
                ' is always T01, and the description is inserted unchanged.
                MeuLog.log("ECF.VendeItem(" & ListadePedidos(k).produto & "," & ListadePedidos(k).Descrição & ",T01," & Replace(ListadePedidos(k).qte, ",", ".") & "," & Replace(ListadePedidos(k).valor, ",", ".") & ")", PathEntNfe)
                Contador = 0
                Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
                    Thread.Sleep(1000)
                    Contador = Contador + 1
                    If Contador > 100 Then Exit Do
                Loop
                LerLog.log(ws_nota, PathSaiNfe)
                If Not ws_ok Then
                    MsgBox("erro na venda de produtos.", vbCritical)
                    Exit Function
                End If
                LimparLog.logEvento(PathSaiNfe)

            End If

        Next
        ws_ok = False
        ws_função = "Totalizar"
        LimparLog.logEvento(PathSaiNfe)
        ' When header discount plus exchange total is positive, it is sent as a negative argument.
        ' CStr text loses any '.' and its ',' becomes '.', so 12.5 formatted as "12,5" is sent as
        ' -12.5.
        If ListadePedidos(0).desconto + ws_descontoTroca > 0 Then
            MeuLog.log("ECF.SubtotalizaCupom(-" & Replace(Replace(CStr(ListadePedidos(0).desconto + ws_descontoTroca), ".", ""), ",", ".") & ")", PathEntNfe)
        Else
            MeuLog.log("ECF.SubtotalizaCupom", PathEntNfe)
        End If


        ' This wait sleeps three seconds per try, so it can last about 303 seconds instead of
        ' about 101.
        Contador = 0
        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
            Thread.Sleep(3000)
            Contador = Contador + 1
            If Contador > 100 Then Exit Do
        Loop
        LerLog.log(ws_nota, PathSaiNfe)
        If Not ws_ok Then
            MsgBox("erro na totalização Do cupom.", vbCritical)
            Exit Function
        End If

        LimparLog.logEvento(PathSaiNfe)

        ' Receipt records are looked up by the order number as document. Each record becomes one
        ' EfetuaPagamento command.
        caixax = Ocaixa.ConsultarcaixaPorDocumento(NúmeroDoPedido)
        If caixax Is Nothing Then
            ' With no records the user is warned, but the whole header valor is still paid with
            ' payment code 01.
            MsgBox("Pedido não possui recebimentos.", vbCritical)
            ws_ok = False
            ws_função = "Pagamento"
            LimparLog.logEvento(PathSaiNfe)
            ' FormatNumber gives two decimals with group separators. Removing '.' and turning ','
            ' into '.' turns 1.234,50 into 1234.50 for the printer.
            MeuLog.log("ECF.EfetuaPagamento(01," & FormatNumber(ListadePedidos(0).valor, 2).Replace(".", "").Replace(",", ".") & ")", PathEntNfe) 'funçao da DLL para fazer o pagamento
            Contador = 0
            Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
                Thread.Sleep(1000)
                Contador = Contador + 1
                If Contador > 100 Then Exit Do
            Loop
            LerLog.log(ws_nota, PathSaiNfe)
            If Not ws_ok Then
                MsgBox("erro na forma de pagamento Do cupom.", vbCritical)
                Exit Function
            End If
            LimparLog.logEvento(PathSaiNfe)
            ws_linha = ws_linha + "vMP =" & FormatNumber(ListadePedidos(0).valor, 2) & vbNewLine


        Else
            For c As Integer = 0 To caixax.Count - 1
                ' The receipt type is matched in upper case. The printer payment code is read from
                ' the PDV section of the ini under a key for that type; when the key is blank, a
                ' fixed code is used.
                Select Case caixax(c).Recebimento.ToUpper
                    Case "DINHEIRO"
                        ws_ok = False
                        ws_função = "Pagamento"
                        LimparLog.logEvento(PathSaiNfe)
                        ' The ini value is read twice, once to test for blank after Trim and once
                        ' to build the command.
                        If Fu_le_Meuini("PDV", "Dinheiro", 10).Trim <> "" Then
                            MeuLog.log("ECF.EfetuaPagamento(" & Fu_le_Meuini("PDV", "Dinheiro", 10).Trim & "," & FormatNumber(caixax(c).valor, 2).Replace(".", "").Replace(",", ".") & ")", PathEntNfe) 'funçao da DLL para fazer o pagamento
                        Else
                            MeuLog.log("ECF.EfetuaPagamento(01," & FormatNumber(caixax(c).valor, 2).Replace(".", "").Replace(",", ".") & ")", PathEntNfe) 'funçao da DLL para fazer o pagamento

                        End If
                        Contador = 0
                        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
                            Thread.Sleep(1000)
                            Contador = Contador + 1
                            If Contador > 100 Then Exit Do
                        Loop
                        LerLog.log(ws_nota, PathSaiNfe)
                        If Not ws_ok Then
                            MsgBox("erro na forma de pagamento Do cupom.", vbCritical)
                            Exit Function
                        End If
                        LimparLog.logEvento(PathSaiNfe)
                    Case "CHEQUE"
                        ws_ok = False
                        ws_função = "Pagamento"
                        LimparLog.logEvento(PathSaiNfe)
                        If Fu_le_Meuini("PDV", "Cheque", 10).Trim <> "" Then
                            MeuLog.log("ECF.EfetuaPagamento(" & Fu_le_Meuini("PDV", "Cheque", 10).Trim & "," & FormatNumber(caixax(c).valor, 2).Replace(".", "").Replace(",", ".") & ")", PathEntNfe) 'funçao da DLL para fazer o pagamento
                        Else
                            MeuLog.log("ECF.EfetuaPagamento(02," & FormatNumber(caixax(c).valor, 2).Replace(".", "").Replace(",", ".") & ")", PathEntNfe) 'funçao da DLL para fazer o pagamento
                        End If
                        Contador = 0
                        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
                            Thread.Sleep(1000)
                            Contador = Contador + 1
                            If Contador > 100 Then Exit Do
                        Loop
                        LerLog.log(ws_nota, PathSaiNfe)
                        If Not ws_ok Then
                            MsgBox("erro na forma de pagamento Do cupom.", vbCritical)
                            Exit Function
                        End If
                        LimparLog.logEvento(PathSaiNfe)
                    Case "CARTÃO CRÉDITO"
                        ws_ok = False
                        ws_função = "Pagamento"
                        LimparLog.logEvento(PathSaiNfe)
                        If Fu_le_Meuini("PDV", "CartaoCredito", 10).Trim <> "" Then
                            MeuLog.log("ECF.EfetuaPagamento(" & Fu_le_Meuini("PDV", "CartaoCredito", 10).Trim & "," & FormatNumber(caixax(c).valor, 2).Replace(".", "").Replace(",", ".") & ")", PathEntNfe) 'funçao da DLL para fazer o pagamento
                        Else
                            MeuLog.log("ECF.EfetuaPagamento(09," & FormatNumber(caixax(c).valor, 2).Replace(".", "").Replace(",", ".") & ")", PathEntNfe) 'funçao da DLL para fazer o pagamento
                        End If
                        Contador = 0
                        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
                            Thread.Sleep(1000)
                            Contador = Contador + 1
                            If Contador > 100 Then Exit Do
                        Loop
                        LerLog.log(ws_nota, PathSaiNfe)
                        If Not ws_ok Then
                            MsgBox("erro na forma de pagamento Do cupom.", vbCritical)
                            Exit Function
                        End If
                        LimparLog.logEvento(PathSaiNfe)
                    Case "CARTÃO DÉBITO"
                        ws_ok = False
                        ws_função = "Pagamento"
                        LimparLog.logEvento(PathSaiNfe)
                        If Fu_le_Meuini("PDV", "CartaoDebito", 10).Trim <> "" Then
                            MeuLog.log("ECF.EfetuaPagamento(" & Fu_le_Meuini("PDV", "CartaoDebito", 10).Trim & "," & FormatNumber(caixax(c).valor, 2).Replace(".", "").Replace(",", ".") & ")", PathEntNfe) 'funçao da DLL para fazer o pagamento
                        Else
                            MeuLog.log("ECF.EfetuaPagamento(08," & FormatNumber(caixax(c).valor, 2).Replace(".", "").Replace(",", ".") & ")", PathEntNfe) 'funçao da DLL para fazer o pagamento
                        End If
                        Contador = 0
                        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
                            Thread.Sleep(1000)
                            Contador = Contador + 1
                            If Contador > 100 Then Exit Do
                        Loop
                        LerLog.log(ws_nota, PathSaiNfe)
                        If Not ws_ok Then
                            MsgBox("erro na forma de pagamento Do cupom.", vbCritical)
                            Exit Function
                        End If
                        LimparLog.logEvento(PathSaiNfe)
                    Case "OUTROS"
                        ws_ok = False
                        ws_função = "Pagamento"
                        LimparLog.logEvento(PathSaiNfe)
                        If Fu_le_Meuini("PDV", "Outros", 10).Trim <> "" Then
                            MeuLog.log("ECF.EfetuaPagamento(" & Fu_le_Meuini("PDV", "Outros", 10).Trim & "," & FormatNumber(caixax(c).valor, 2).Replace(".", "").Replace(",", ".") & ")", PathEntNfe) 'funçao da DLL para fazer o pagamento
                        Else
                            MeuLog.log("ECF.EfetuaPagamento(06," & FormatNumber(caixax(c).valor, 2).Replace(".", "").Replace(",", ".") & ")", PathEntNfe) 'funçao da DLL para fazer o pagamento
                        End If
                        Contador = 0
                        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
                            Thread.Sleep(1000)
                            Contador = Contador + 1
                            If Contador > 100 Then Exit Do
                        Loop
                        LerLog.log(ws_nota, PathSaiNfe)
                        If Not ws_ok Then
                            MsgBox("erro na forma de pagamento Do cupom.", vbCritical)
                            Exit Function
                        End If
                        LimparLog.logEvento(PathSaiNfe)

                    ' Unmatched receipt types use the same Outros key and 06 fallback as OUTROS.
                    Case Else 'case default, para pagamentos nao categorizados
                        ws_ok = False
                        ws_função = "Pagamento"
                        LimparLog.logEvento(PathSaiNfe)
                        If Fu_le_Meuini("PDV", "Outros", 10).Trim <> "" Then
                            MeuLog.log("ECF.EfetuaPagamento(" & Fu_le_Meuini("PDV", "Outros", 10).Trim & "," & FormatNumber(caixax(c).valor, 2).Replace(".", "").Replace(",", ".") & ")", PathEntNfe) 'funçao da DLL para fazer o pagamento
                        Else
                            MeuLog.log("ECF.EfetuaPagamento(06," & FormatNumber(caixax(c).valor, 2).Replace(".", "").Replace(",", ".") & ")", PathEntNfe) 'funçao da DLL para fazer o pagamento
                        End If
                        Contador = 0
                        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
                            Thread.Sleep(1000)
                            Contador = Contador + 1
                            If Contador > 100 Then Exit Do
                        Loop
                        LerLog.log(ws_nota, PathSaiNfe)
                        If Not ws_ok Then
                            MsgBox("erro na forma de pagamento Do cupom.", vbCritical)
                            Exit Function
                        End If
                        LimparLog.logEvento(PathSaiNfe)
                End Select
            Next
        End If
        ws_ok = False
        ws_função = "FechaCupom"
        LimparLog.logEvento(PathSaiNfe)
        ' The closing message carries the summed tax estimate with two decimals.
        MeuLog.log("ECF.FechaCupom (Valor Aproximado dos Tributos Conforme Lei Nº 12.741/2012 R$ " & FormatNumber(ws_TotalImposto, 2) & " Fonte: IBPT.)", PathEntNfe)
        Contador = 0
        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
            Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then Exit Do
        Loop
        LerLog.log(ws_nota, PathSaiNfe)
        If Not ws_ok Then
            MsgBox("erro no fechamento do cupom.", vbCritical)
            Exit Function
        End If

        LimparLog.logEvento(PathSaiNfe)
        ws_ok = False
        ws_função = "Status"
        LimparLog.logEvento(PathSaiNfe)
        ' A successful NumCOO reply holds the COO in Xmotivo after an "OK:" prefix. A failure here
        ' only shows a message, and the form still closes below.
        MeuLog.log("ECF.NumCOO", PathEntNfe)
        Contador = 0
        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
            Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then Exit Do
        Loop
        LerLog.log(ws_nota, PathSaiNfe)
        If Not ws_ok Then
            MsgBox("erro verificando COO do cupom.", vbCritical)
        Else
            ws_ECFCOO = Xmotivo.Replace("OK:", "").Trim
        End If

        LimparLog.logEvento(PathSaiNfe)

        ' After printing, the main form header is rewritten and its screen cleared, and ws_cpf is
        ' emptied so the next sale starts without a customer document.
        FrmPrincipal.RegravarHeader()
        Me.Refresh()

        ws_ECFCOO = ""
        ws_cpf = ""
        FrmPrincipal.LimparTelaPrincipal()
        Me.Close()
        FrmPrincipal.Focus()
        Button3.Enabled = True
        Cursor = Cursors.Default
        Finally
            ' These run on every exit from the Try, including each Exit Function and any
            ' exception, restoring Button1 to its saved state.
            Button1.Enabled = Button1Habilitado
            Button3.Enabled = True
            Cursor = Cursors.Default
        End Try

    End Function


End Class
End Namespace
