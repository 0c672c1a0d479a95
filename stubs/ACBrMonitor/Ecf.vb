' Stand-in for ACBrMonitor's ECF.* commands and the fiscal printer behind them (receipts printed through PrintDocument).
Imports Pdv

''' <summary>
''' A fiscal printer's receipt cycle: free, sale (AbreCupom, VendeItem), payment (SubtotalizaCupom,
''' EfetuaPagamento), closed (FechaCupom prints it). Out-of-turn commands get ERRO. The COO
''' and the last coupon are the Bematech printer's (stubs/Bematech), which the PDV's F10 cancels.
''' </summary>
Public Module Ecf
    Private Estado As String = "estLivre"
    Private Itens As New List(Of String())
    Private Pagamentos As New List(Of String())
    Private Desconto As Decimal
    Private Consumidor As String = ""

    Private ReadOnly Property Total As Decimal
        Get
            Return Itens.Sum(Function(i) Math.Round(Num(i(3)) * Num(i(4)), 2)) - Desconto
        End Get
    End Property

    Public Function Executar(ByVal Metodo As String, ByVal Args As String) As String
        Dim a = Args.Split(","c)
        Select Case Metodo
            ' Both commands answer OK without reaching any device, unlike ACBrMonitor, where
            ' ECF.Ativar fails when the configured printer cannot be reached.
            Case "ATIVAR", "DESATIVAR" : Return "OK"
            Case "ESTADO" : Return "OK: " & Estado
            Case "NUMCOO" : Return "OK: " & UltimoCOO().ToString("000000")
            Case "TESTAPODEABRIRCUPOM" : Return If(Estado = "estLivre", "OK", "ERRO: Cupom fiscal aberto (" & Estado & ")")
            Case "ABRECUPOM"
                If Estado <> "estLivre" Then Return "ERRO: Cupom fiscal aberto (" & Estado & ")"
                Itens.Clear() : Pagamentos.Clear() : Desconto = 0
                Consumidor = Args.Trim
                ProximoCOO()
                Estado = "estVenda"
                Return "OK"
            Case "VENDEITEM"
                If Estado <> "estVenda" Then Return "ERRO: Cupom fiscal não está aberto para venda"
                If a.Length < 5 Then Return "ERRO: Parâmetros inválidos"
                ' Código, descrição (may hold commas), alíquota, quantidade, valor unitário.
                Dim Item = {a(0), String.Join(",", a.Skip(1).Take(a.Length - 4)), a(a.Length - 3), a(a.Length - 2), a(a.Length - 1)}
                If Num(Item(3)) <= 0 OrElse Num(Item(4)) < 0 Then Return "ERRO: Quantidade ou valor inválido"
                Itens.Add(Item)
                Return "OK"
            Case "SUBTOTALIZACUPOM"
                If Estado <> "estVenda" OrElse Itens.Count = 0 Then Return "ERRO: Nenhum item vendido"
                ' Only a negative value counts, as a discount, and a positive one is dropped,
                ' whereas ACBrMonitor's ECF.SubtotalizaCupom takes a positive value as a
                ' surcharge.
                Desconto = -Math.Min(Num(a(0)), 0)
                If Desconto >= Total + Desconto Then Return "ERRO: Desconto maior que o subtotal"
                Estado = "estPagamento"
                Return "OK"
            Case "EFETUAPAGAMENTO"
                If Estado <> "estPagamento" Then Return "ERRO: Cupom não está em pagamento"
                If a.Length < 2 OrElse Num(a(1)) <= 0 Then Return "ERRO: Valor de pagamento inválido"
                Pagamentos.Add({a(0).Trim, a(1)})
                Return "OK"
            Case "FECHACUPOM"
                If Estado <> "estPagamento" Then Return "ERRO: Cupom não está em pagamento"
                Dim Pago = Pagamentos.Sum(Function(p) Num(p(1)))
                If Pago < Total Then Return "ERRO: Pagamento insuficiente: " & Dec(Pago) & " de " & Dec(Total)
                Cupom(Args.Trim, Pago).Imprimir(Impressora(), 1, "COO " & UltimoCOO())
                CupomFechado(Total)
                Estado = "estLivre"
                Return "OK"
            Case "CANCELACUPOM"
                ' Cancels in any state and prints nothing, whereas ACBrMonitor's ECF.CancelaCupom
                ' has the printer print the cancellation.
                Estado = "estLivre"
                Return "OK"
            Case "SUPRIMENTO", "SANGRIA"
                If Estado <> "estLivre" Then Return "ERRO: Cupom fiscal aberto (" & Estado & ")"
                If Num(a(0)) <= 0 Then Return "ERRO: Valor inválido"
                ProximoCOO()
                Dim d As New Documento
                d.Texto("COMPROVANTE NÃO FISCAL", True, True)
                d.Texto("COO: " & UltimoCOO().ToString("000000") & "  " & Now.ToString("dd/MM/yyyy HH:mm:ss"), True)
                d.Traco()
                d.Par(Metodo, Dec(Num(a(0))), True)
                If a.Length > 1 Then d.Texto(String.Join(",", a.Skip(1)))
                d.Imprimir(Impressora(), 1, StrConv(Metodo, VbStrConv.ProperCase))
                Return "OK"
        End Select
        Return "ERRO: Comando não reconhecido: ECF." & Metodo
    End Function

    Private Function UltimoCOO() As Long
        Dim n As String = ""
        Bematech_FI_NumeroCupom(n)
        Return CLng(n)
    End Function

    Private Function Impressora() As String
        Return Config.Ler("ECF", "Impressora", Config.Ler("Impressao", "Impressora"))
    End Function

    Private Function Cupom(ByVal Mensagem As String, ByVal Pago As Decimal) As Documento
        Dim d As New Documento
        d.Texto("CUPOM FISCAL", True, True)
        d.Texto("COO: " & UltimoCOO().ToString("000000") & "  " & Now.ToString("dd/MM/yyyy HH:mm:ss"), True)
        If Consumidor <> "" Then d.Texto("CPF/CNPJ consumidor: " & Consumidor)
        d.Traco()
        d.Texto("ITEM CÓDIGO DESCRIÇÃO QTD x VL.UNIT ST VL.ITEM", False, True)
        For i = 0 To Itens.Count - 1
            Dim t = Itens(i)
            d.Texto((i + 1).ToString("000") & " " & t(0) & " " & t(1))
            d.Par("    " & Dec(Num(t(3)), 3) & " x " & Dec(Num(t(4))) & " " & t(2), Dec(Math.Round(Num(t(3)) * Num(t(4)), 2)))
        Next
        d.Traco()
        If Desconto > 0 Then d.Par("Desconto", "-" & Dec(Desconto))
        d.Par("TOTAL R$", Dec(Total), True)
        For Each p In Pagamentos
            d.Par("Forma " & p(0), Dec(Num(p(1))))
        Next
        d.Par("Troco R$", Dec(Pago - Total))
        If Mensagem <> "" Then d.Texto(Mensagem)
        Return d
    End Function
End Module
