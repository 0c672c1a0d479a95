Imports System.Data.OleDb
Imports System.IO

Namespace Pdv
Partial Public Class FrmRecebimento
    Inherits System.Windows.Forms.Form

    ' F5: confirma o recebimento do pedido em NúmeroDoPedido com as cinco formas digitadas.
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Checking all five fields first keeps recalcularRecebimento from throwing. It converts
        ' each field with CDbl, so a non-numeric entry becomes a status message instead of an
        ' exception. TxtTotal is not checked here.
        If Not IsNumeric(TxtDinheiro.Text) OrElse Not IsNumeric(TxtCheque.Text) OrElse Not IsNumeric(TxtCartãoDebito.Text) _
           OrElse Not IsNumeric(TxtCartãoCrédito.Text) OrElse Not IsNumeric(TxtOutros.Text) Then
            lblValorStatus.Text = "Valor inválido."
            Exit Sub
        End If
        ' The received amount and the change are recalculated from the fields as they are now, so
        ' the comparison below and the change written to caixa match what is typed. Example: a
        ' 65,30 total paid with 50,00 cash and 20,00 debit gives 70,00 received and 4,70 change.
        recalcularRecebimento()
        ' An underpayment stops here before any connection is opened, so no caixa row is written
        ' for a partial payment.
        If CDec(TxtRecebido.Text) < CDec(TxtTotal.Text) Then
            lblValorStatus.Text = "Valor recebido menor que o total."
            Exit Sub
        End If
        ' Val returns 0 for empty or non-numeric text, so a missing order number is rejected
        ' before any database work.
        If Val(NúmeroDoPedido) = 0 Then
            lblValorStatus.Text = "Pedido não informado."
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        ' O troco sai do dinheiro: o caixa guarda o que ficou em cada forma.
        Dim troco As Decimal = CDec(txtTroco.Text)
        ' Change can only come out of the cash. With a 65,30 total, 10,00 cash and 60,00 credit
        ' give 4,70 change, which fits in the cash and is accepted. 70,00 credit with no cash
        ' gives the same 4,70 change against 0 cash and is refused.
        If troco > CDec(TxtDinheiro.Text) Then
            Cursor = Cursors.Default
            lblValorStatus.Text = "Troco maior que o dinheiro recebido."
            Exit Sub
        End If
        ' Each pair holds the Recebimento text and the amount kept in the till. Cash is net of
        ' change, so 50,00 cash with 4,70 change keeps 45,30. ImprimirSATACBR later maps these
        ' texts to payment codes by substring.
        Dim formas = {("Dinheiro", CDec(TxtDinheiro.Text) - troco), ("Cheque", CDec(TxtCheque.Text)), ("Cartão Débito", CDec(TxtCartãoDebito.Text)),
                      ("Cartão Crédito", CDec(TxtCartãoCrédito.Text)), ("Outros", CDec(TxtOutros.Text))}
        ' The shared Conexao field is replaced, and this one connection serves every insert and
        ' update below.
        Conexao = New OleDbConnection(ConnectionString)
        ' State 0 is ConnectionState.Closed.
        If Conexao.State = 0 Then Conexao.Open()
        Try
            ' Each insert commits on its own. If one throws, the rows already written stay in
            ' caixa, and the order status update below is not reached.
            For Each forma In formas
                ' A form with a zero amount gets no row. When the change uses up all the cash, the
                ' cash row is skipped as well.
                If forma.Item2 = 0 Then Continue For
                ' The next lançamento is read again before every insert, so the forms get
                ' consecutive numbers. For example, with a current max of 120, cash gets 121 and
                ' debit gets 122.
                cmd = New OleDbCommand("select max(lançamento) from caixa", Conexao)
                Dim último = cmd.ExecuteScalar()
                ' OleDb placeholders are positional, so the AddWithValue calls below must follow
                ' the order of the values list. DC 'C', blank banco and agência, and movto '0' are
                ' fixed literals.
                cmd = New OleDbCommand("insert into caixa (lançamento, Data, DC, Recebimento, Valor, documento, banco, agência, vencto, pedidos, movto, valorrecebido, operador, obs)" _
                                     & " values (?, ?, 'C', ?, ?, ?, ' ', ' ', ?, ?, '0', ?, ?, ?)", Conexao)
                ' On an empty caixa table, max returns DBNull, which counts as 0, so the first row
                ' gets lançamento 1.
                cmd.Parameters.AddWithValue("?", If(IsDBNull(último) OrElse último Is Nothing, 0, CInt(último)) + 1)
                cmd.Parameters.AddWithValue("?", Today)
                cmd.Parameters.AddWithValue("?", forma.Item1)
                cmd.Parameters.AddWithValue("?", forma.Item2)
                ' documento holds the order number as text. ImprimirSATACBR passes the same number
                ' to ConsultarcaixaPorDocumento to build the payment sections.
                cmd.Parameters.AddWithValue("?", CStr(NúmeroDoPedido))
                cmd.Parameters.AddWithValue("?", Today)
                cmd.Parameters.AddWithValue("?", NúmeroDoPedido & "-")
                ' valorrecebido keeps the cash handed over before the change is taken out. With
                ' 50,00 cash and 4,70 change, Valor is 45,30 and valorrecebido is 50,00. The other
                ' forms store the same amount in both columns.
                cmd.Parameters.AddWithValue("?", If(forma.Item1 = "Dinheiro", forma.Item2 + troco, forma.Item2))
                cmd.Parameters.AddWithValue("?", CStr(CódigoOperador))
                ' The obs text marks grouped retira receipts. Every other receipt leaves obs
                ' empty.
                cmd.Parameters.AddWithValue("?", If(WS_Opção = "ReceberRetira", "Agrupa Retira", ""))
                cmd.ExecuteNonQuery()
            Next
            ' This status update runs only after every caixa insert has succeeded, because an
            ' exception jumps straight to the Catch.
            cmd = New OleDbCommand("update pedidos set status = '1' where número = ?", Conexao)
            cmd.Parameters.AddWithValue("?", Val(NúmeroDoPedido))
            cmd.ExecuteNonQuery()
            ' Agrupamento de retiras: as retiras do pedido ficam pagas.
            If WS_Opção = "ReceberRetira" Then
                ' Every retirada row whose pedidoagrupado equals this order number is marked 'P'
                ' with today as the payment date.
                cmd = New OleDbCommand("update retirada set flag = 'P', pagto = ? where pedidoagrupado = ?", Conexao)
                cmd.Parameters.AddWithValue("?", Today)
                cmd.Parameters.AddWithValue("?", CStr(NúmeroDoPedido))
                cmd.ExecuteNonQuery()
            End If
            ' The success log sits inside the Try, so it is written only when all the writes above
            ' completed.
            MeuLog.log(String.Format(Now & " - PDV - Pedido recebido: " & NúmeroDoPedido & " total: " & TxtTotal.Text & " troco: " & txtTroco.Text), App_Path() & "LOGPDV.dat")
        Catch ex As Exception
            ' The Catch closes the connection and resets the cursor itself before leaving. On
            ' failure, the stock movement and the button changes below never run.
            Conexao.Close()
            Cursor = Cursors.Default
            MsgBox("Erro Gravando Recebimento: " & ex.Message, vbCritical)
            MeuLog.log(String.Format(Now & " - PDV - Erro gravando recebimento: " & NúmeroDoPedido & " " & ex.Message), App_Path() & "LOGPDV.dat")
            Exit Sub
        End Try
        Conexao.Close()
        ' The stock is moved only after Conexao is closed, because MovimentarEstoque opens its own
        ' connection. Grouped retira receipts skip the stock movement entirely.
        If WS_Opção <> "ReceberRetira" Then BaixarEstoque(NúmeroDoPedido)
        Cursor = Cursors.Default
        lblValorStatus.Text = "Recebido. Troco R$ " & txtTroco.Text
        ' Disabling Button1 keeps F5 from recording the same receipt twice. The Escape handler
        ' checks this disabled state. Button4 gets focus, so F12 or Enter finishes the sale.
        Button1.Enabled = False
        Button4.Enabled = True
        Button4.Focus()
    End Sub

    ' F9: cupom não fiscal do pedido.
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' No order number is passed here, so which order prints is decided inside
        ' cImpressao_Cupom_Nao_Fiscal.
        Dim imp As New cImpressao_Cupom_Nao_Fiscal
        imp.ImprimirSegundaVia()
    End Sub

    ' F8: cupom fiscal no ECF pelo ACBrMonitor.
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ImprimirECFACBR(Val(NúmeroDoPedido), ws_cpf)
    End Sub

    ' F12: encerra o recebimento e devolve a tela da venda limpa.
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' WS_Opção is reset so the next receipt starts as a normal one. Button1 and the status are
        ' restored in case this form instance is shown again.
        FrmPrincipal.LimparTelaPrincipal()
        WS_Opção = ""
        Button1.Enabled = True
        lblValorStatus.Text = ""
        Me.Close()
    End Sub

    ' F7: documento fiscal do pedido (NFC-e ou SAT, como o estoque.ini manda).
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' NFC-e takes precedence. When both the NFC-e and SAT flags are S, only the NFC-e manager
        ' opens. When neither is S, the classGeraVendaSAT path is used.
        If Fu_le_Meuini("PDV", "UtilizarNFCe", 3).Trim.ToUpper = "S" Then
            NFCe_Gerenciador.ShowDialog()
        ElseIf Trim(Fu_le_Meuini("SAT", "ATIVO", 10)).ToUpper = "S" Then
            ImprimirSATACBR(NúmeroDoPedido, ws_cpf)
        Else
            ImprimirSAT(NúmeroDoPedido, ws_cpf)
        End If
    End Sub

    ''' <summary>
    ''' This recalculates as the user types, but only once all six fields parse.
    ''' recalcularRecebimento converts each field with CDbl and would throw on partial input such as
    ''' an empty field.
    ''' </summary>
    Private Sub TxtOutros_TextChanged(sender As Object, e As EventArgs) Handles TxtOutros.TextChanged
        If IsNumeric(TxtOutros.Text) AndAlso IsNumeric(TxtDinheiro.Text) AndAlso IsNumeric(TxtCheque.Text) AndAlso IsNumeric(TxtCartãoDebito.Text) _
           AndAlso IsNumeric(TxtCartãoCrédito.Text) AndAlso IsNumeric(TxtTotal.Text) Then recalcularRecebimento()
    End Sub

    ' Soma a quantidade de cada item às saídas do produto ([PDV]AtualizarEstoque=N não baixa).
    Public Sub BaixarEstoque(ByVal número As String)
        ' The "+" sign makes MovimentarEstoque add each item quantity to saídas.
        MovimentarEstoque(número, "+")
    End Sub

    ' Devolve ao estoque as saídas do pedido excluído.
    Public Sub EstornarEstoque(ByVal número As Double)
        ' The Double is turned back into text, and MovimentarEstoque reads it again with Val.
        MovimentarEstoque(CStr(número), "-")
    End Sub

    ''' <summary>
    ''' sinal is joined into the SQL text rather than passed as a parameter. The two callers pass
    ''' only "+" or "-".
    ''' </summary>
    Private Sub MovimentarEstoque(número As String, sinal As String)
        If Fu_le_Meuini("PDV", "AtualizarEstoque", 3).Trim.ToUpper = "N" Then Exit Sub
        Dim con As New OleDbConnection(ConnectionString)
        Try
            con.Open()
            Dim itens As New List(Of (String, Double))
            ' Only rows with lançamento above 0 are items. The lançamento 0 row is the one
            ' ImprimirSATACBR stamps with the CF-e key.
            Dim leitura As New OleDbCommand("select produto, qte from pedidos where número = ? and lançamento > 0", con)
            leitura.Parameters.AddWithValue("?", Val(número))
            ' All items are read into a list first, so the reader is closed before the update
            ' commands reuse the same connection.
            Using leitor = leitura.ExecuteReader()
                Do While leitor.Read
                    itens.Add((CStr(leitor("produto")), CDbl(leitor("qte"))))
                Loop
            End Using
            For Each item In itens
                ' Each order line runs its own update. Two lines of the same product with qte 2
                ' and 3 move saídas by 5 in total.
                Dim baixa As New OleDbCommand("update produtos set saídas = saídas " & sinal & " ? where estoque_codigo = ?", con)
                baixa.Parameters.AddWithValue("?", item.Item2)
                baixa.Parameters.AddWithValue("?", item.Item1)
                baixa.ExecuteNonQuery()
            Next
            MeuLog.log(String.Format(Now & " - PDV - Estoque " & If(sinal = "+", "baixado", "estornado") & " do pedido: " & número), App_Path() & "LOGPDV.dat")
        Catch ex As Exception
            ' A failure only shows a message, with no log entry. Updates made before the failure
            ' stay applied.
            MsgBox("Erro atualizando estoque do pedido " & número & ": " & ex.Message, vbCritical)
        Finally
            con.Close()
        End Try
    End Sub

    ' Retira: os itens do pedido ficam em aberto na conta do cliente (ws_codcli).
    Public Sub GravandoRetira()
        ' Each item becomes a retirada row with flag '0' and an empty pedidoagrupado.
        ' Button1_Click's retira branch later marks rows whose pedidoagrupado matches as paid.
        Dim con As New OleDbConnection(ConnectionString)
        Try
            con.Open()
            ' This overwrites the shared ListadePedidos. The Exit Sub inside the Try still runs
            ' the Finally, so the connection is closed.
            ListadePedidos = opedido.ConsultarPedidoItens(NúmeroDoPedido)
            If ListadePedidos Is Nothing Then Exit Sub
            For Each item As Model.Pedidos In ListadePedidos
                If item.lançamento = 0 Then Continue For
                ' There are twelve placeholders, filled in order by the twelve AddWithValue calls
                ' below. flag and pedidoagrupado are literals.
                Dim ins As New OleDbCommand("insert into retirada (cliente, pedido, produto, lançamento, referência, qte, data, hora, valor, vendedor, flag, desconto, acrescimo, pedidoagrupado)" _
                                          & " values (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, '0', ?, ?, '')", con)
                ins.Parameters.AddWithValue("?", ws_codcli)
                ins.Parameters.AddWithValue("?", CStr(NúmeroDoPedido))
                ' A Nothing produto is written as an empty string.
                ins.Parameters.AddWithValue("?", If(item.produto, ""))
                ins.Parameters.AddWithValue("?", item.lançamento)
                ins.Parameters.AddWithValue("?", If(item.referência, ""))
                ins.Parameters.AddWithValue("?", item.qte)
                ins.Parameters.AddWithValue("?", Today)
                ' data receives only today's date, while hora receives the full current date and
                ' time.
                ins.Parameters.AddWithValue("?", Now)
                ins.Parameters.AddWithValue("?", item.valor)
                ins.Parameters.AddWithValue("?", item.vendedor)
                ins.Parameters.AddWithValue("?", item.desconto)
                ins.Parameters.AddWithValue("?", item.acrescimo)
                ins.ExecuteNonQuery()
            Next
            MeuLog.log(String.Format(Now & " - PDV - Retira gravada, pedido: " & NúmeroDoPedido & " cliente: " & ws_codcli), App_Path() & "LOGPDV.dat")
        Catch ex As Exception
            MsgBox("Erro gravando retira: " & ex.Message, vbCritical)
            MeuLog.log(String.Format(Now & " - PDV - Erro gravando retira: " & NúmeroDoPedido & " " & ex.Message), App_Path() & "LOGPDV.dat")
        Finally
            con.Close()
        End Try
    End Sub

    ' Venda da cantina paga com saldo: os itens vão para vendas no banco da cantina.
    Public Sub GravandoMovimentoOnLine()
        ' This writes to the database reached through ConnectionStringSaldo, not ConnectionString,
        ' and stores ws_codcli in a_rgm.
        Dim con As New OleDbConnection(ConnectionStringSaldo)
        Try
            con.Open()
            ListadePedidos = opedido.ConsultarPedidoItens(NúmeroDoPedido)
            If ListadePedidos Is Nothing Then Exit Sub
            For Each item As Model.Pedidos In ListadePedidos
                If item.lançamento = 0 Then Continue For
                ' pedido is stored as a number through Val, whereas retirada stores it as text.
                ' contador receives the item's lançamento.
                Dim ins As New OleDbCommand("insert into vendas (a_rgm, pedido, produto, descrição, qtde, valor, data, contador) values (?, ?, ?, ?, ?, ?, ?, ?)", con)
                ins.Parameters.AddWithValue("?", ws_codcli)
                ins.Parameters.AddWithValue("?", Val(NúmeroDoPedido))
                ins.Parameters.AddWithValue("?", If(item.produto, ""))
                ins.Parameters.AddWithValue("?", If(item.Descrição, ""))
                ins.Parameters.AddWithValue("?", item.qte)
                ins.Parameters.AddWithValue("?", item.valor)
                ins.Parameters.AddWithValue("?", Now)
                ins.Parameters.AddWithValue("?", item.lançamento)
                ins.ExecuteNonQuery()
            Next
            MeuLog.log(String.Format(Now & " - PDV - Vendas on-line gravadas, pedido: " & NúmeroDoPedido & " cliente: " & ws_codcli), App_Path() & "LOGPDV.dat")
        Catch ex As Exception
            MsgBox("Erro gravando movimento on-line: " & ex.Message, vbCritical)
            MeuLog.log(String.Format(Now & " - PDV - Erro gravando vendas on-line: " & NúmeroDoPedido & " " & ex.Message), App_Path() & "LOGPDV.dat")
        Finally
            con.Close()
        End Try
    End Sub

    ' CF-e SAT pelas classes do equipamento SAT.
    Public Sub ImprimirSAT(ByVal número As String, ByVal cpf As String)
        ' ws_cpf is set before GerandoVendaSAT runs, because that method is given only the order
        ' number.
        ws_cpf = cpf
        Dim venda As New classGeraVendaSAT
        venda.GerandoVendaSAT(número)
    End Sub

    ''' <summary>
    ''' CF-e SAT pelo ACBrMonitor: grava o INI da venda, manda SAT.CriarEnviarCFe, guarda a chave
    ''' no pedido e em PedidosSAT e imprime o extrato.
    ''' </summary>
    Public Sub ImprimirSATACBR(ByVal número As String, ByVal cpf As String)
        ' ListadePedidos(0).valor is used as the order value below: in the negative check, in the
        ' fallback cash payment and in PedidosSAT.Valor.
        ListadePedidos = opedido.ConsultarPedidoItens(número)
        If ListadePedidos Is Nothing Then
            MsgBox("Pedido não encontrado.", vbCritical)
            Exit Sub
        End If
        If ListadePedidos(0).valor < 0 Then
            MsgBox("Valor não pode ser negativo.", vbCritical)
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        Dim ini As New System.Text.StringBuilder
        ' ponto always writes a dot as the decimal separator, whatever the culture. For example,
        ' 4,7 becomes "4.70".
        Dim ponto = Function(v As Decimal) v.ToString("0.00", Globalization.CultureInfo.InvariantCulture)
        ini.AppendLine("[infCFe]").AppendLine("versao=" & Fu_le_Meuini("SAT", "Versao", 10).Trim)
        ini.AppendLine("[Identificacao]").AppendLine("signAC=" & Fu_le_Meuini("SAT", "SignAC", 350).Trim).AppendLine("numeroCaixa=1")
        ini.AppendLine("[Emitente]").AppendLine("CNPJ=" & Fu_le_Meuini("SAT", "CNPJ", 20).Trim).AppendLine("IE=" & Fu_le_Meuini("SAT", "InscricaoEstadual", 20).Trim) _
           .AppendLine("IM=" & Fu_le_Meuini("SAT", "InscricaoMunicipal", 20).Trim).AppendLine("indRatISSQN=N")
        ini.AppendLine("[Destinatario]").AppendLine("CNPJCPF=" & EliminaPontoseBarras(If(cpf, "")))
        ' n counts only the product lines written, so the sections run 001, 002 and so on without
        ' gaps when discount lines are skipped.
        Dim n As Integer = 0
        Dim desconto As Decimal = 0
        For Each item As Model.Pedidos In ListadePedidos
            If item.lançamento = 0 Then Continue For
            ' Linhas negativas (descontos) vão para o desconto sobre o subtotal.
            If item.valor * item.qte < 0 Then desconto += -item.valor * item.qte : Continue For
            n += 1
            ' When the product is not found, NCM is left empty, CFOP falls back to 5102 and the
            ' unit falls back to UN. A blank CFOP or unit on a found product gets the same
            ' defaults.
            Dim p As Model.Produtos = Oprodutos.ConsultarProdutoPorCódigo(item.produto)
            Dim s = Format(n, "000")
            ini.AppendLine("[Produto" & s & "]").AppendLine("cProd=" & item.produto).AppendLine("xProd=" & item.Descrição) _
               .AppendLine("NCM=" & If(p Is Nothing, "", p.NCM)).AppendLine("CFOP=" & If(p Is Nothing OrElse Trim(p.cfop) = "", "5102", p.cfop)) _
               .AppendLine("uCom=" & If(p Is Nothing OrElse Trim(p.estoque_unidade) = "", "UN", p.estoque_unidade)) _
               .AppendLine("qCom=" & item.qte.ToString("0.0000", Globalization.CultureInfo.InvariantCulture)).AppendLine("vUnCom=" & ponto(item.valor)).AppendLine("indRegra=A")
            ' CSOSN takes the last three characters of the trimmed SitTributária. For example,
            ' "0102" gives "102". A value shorter than three characters, or a missing product,
            ' also gives 102.
            ini.AppendLine("[ICMS" & s & "]").AppendLine("Orig=0").AppendLine("CSOSN=" & If(p Is Nothing OrElse Len(Trim(p.SitTributária)) < 3, "102", Strings.Right(Trim(p.SitTributária), 3)))
            ' Every item gets the fixed PIS and COFINS CST 49.
            ini.AppendLine("[PIS" & s & "]").AppendLine("CST=49").AppendLine("[COFINS" & s & "]").AppendLine("CST=49")
        Next
        ini.AppendLine("[Total]").AppendLine("[DescAcrEntr]").AppendLine("vDescSubtot=" & ponto(desconto))
        ' As formas do recebimento (caixa do pedido), como no INI da NFC-e; sem caixa, o total em dinheiro.
        caixax = If(Ocaixa.ConsultarcaixaPorDocumento(número), New List(Of Model.Caixa) From {New Model.Caixa With {.Recebimento = "Dinheiro", .valor = ListadePedidos(0).valor}})
        For j = 0 To caixax.Count - 1
            Dim forma = caixax(j).Recebimento.ToUpper
            ' The form is matched by substring on the upper-cased text. Dinheiro gives 01, Cheque
            ' 02, Cartão Crédito 03 and Cartão Débito 04. Outros, or anything unmatched, gives 99.
            ini.AppendLine("[Pagto" & Format(j + 1, "000") & "]").AppendLine("cMP=" & If(forma.Contains("DINHEIRO"), "01", If(forma.Contains("CHEQUE"), "02", If(forma.Contains("CRÉDITO") OrElse forma.Contains("CREDITO"), "03",
                If(forma.Contains("DÉBITO") OrElse forma.Contains("DEBITO"), "04", "99"))))).AppendLine("vMP=" & ponto(caixax(j).valor))
        Next
        ini.AppendLine("[DadosAdicionais]").AppendLine("infCpl=Pedido: " & número)
        ' The file name depends only on the order number, so sending the same order again
        ' overwrites its INI. CreateDirectory does nothing when the folder already exists.
        Dim arquivo = App_Path() & "SAT" & Path.DirectorySeparatorChar & "venda-" & número & ".ini"
        Directory.CreateDirectory(Path.GetDirectoryName(arquivo))
        File.WriteAllText(arquivo, ini.ToString)

        ' ws_ok is cleared first so that a True left from an earlier command is not taken as this
        ' call's result.
        ws_ok = False
        ws_função = "CriarEnviarCFe"
        ' The response file is cleared before the command is written to PathEntNfe. This way, the
        ' loop below waits for a new response rather than an old one.
        LimparLog.logEvento(PathSaiNfe)
        MeuLog.log("SAT.CriarEnviarCFe(" & arquivo & ")", PathEntNfe)
        Contador = 0
        ' Dir returns "" while the response file is absent. The loop checks once a second and
        ' gives up after about 101 seconds, then reads whatever is there.
        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
            Threading.Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then Exit Do
        Loop
        LerLog.log(ws_nota, PathSaiNfe)
        Cursor = Cursors.Default
        If Not ws_ok Then
            MsgBox(Xmotivo, vbCritical)
            MeuLog.log(String.Format(Now & " - PDV - SAT rejeitado, pedido: " & número & " " & Xmotivo), App_Path() & "LOGPDV.dat")
            Exit Sub
        End If

        Dim con As New OleDbConnection(ConnectionString)
        Dim conSAT As New OleDbConnection(ConnectionStringSAT)
        Try
            con.Open()
            ' The key goes only to the lançamento 0 row. numnota takes six characters of the key
            ' starting at position 32, since Mid counts from 1.
            Dim up As New OleDbCommand("update pedidos set chave = ?, numnota = ? where número = ? and lançamento = 0", con)
            up.Parameters.AddWithValue("?", ws_chave)
            up.Parameters.AddWithValue("?", Mid(ws_chave, 32, 6))
            up.Parameters.AddWithValue("?", Val(número))
            up.ExecuteNonQuery()
            conSAT.Open()
            ' The next Contador is the current max plus 1. An empty PedidosSAT table yields
            ' DBNull, so the first row gets 1.
            Dim máximo = New OleDbCommand("select max(Contador) from PedidosSAT", conSAT).ExecuteScalar()
            Dim ins As New OleDbCommand("insert into PedidosSAT (Pedido, Contador, Data, Hora, Flag, Motivo, Chave, Valor, CPF, nCFe) values (?, ?, ?, ?, '0', ?, ?, ?, ?, ?)", conSAT)
            ins.Parameters.AddWithValue("?", Val(número))
            ins.Parameters.AddWithValue("?", If(IsDBNull(máximo) OrElse máximo Is Nothing, 0, CInt(máximo)) + 1)
            ins.Parameters.AddWithValue("?", Today)
            ins.Parameters.AddWithValue("?", CStr(TimeOfDay))
            ' Motivo keeps at most the first 19 characters of Xmotivo. nCFe stores Val of the same
            ' six characters written to numnota.
            ins.Parameters.AddWithValue("?", Strings.Left(Xmotivo, 19))
            ins.Parameters.AddWithValue("?", ws_chave)
            ins.Parameters.AddWithValue("?", ListadePedidos(0).valor)
            ins.Parameters.AddWithValue("?", If(cpf, ""))
            ins.Parameters.AddWithValue("?", Val(Mid(ws_chave, 32, 6)))
            ins.ExecuteNonQuery()
            ' O XML fica também em SAT\Autorizadas, onde o extrato do cancelamento (e a reimpressão) o leem.
            Directory.CreateDirectory(PastaSistema & "SAT/Autorizadas/" & Format(Today.Month, "#00") & "-" & Today.Year)
            File.Copy(NomeArquivoSat, PastaSistema & "SAT\Autorizadas\" & Format(Today.Month, "#00") & "-" & Today.Year & "\CFe" & ws_chave & ".xml", True)
            MeuLog.log(String.Format(Now & " - PDV - SAT emitido, pedido: " & número & " chave: " & ws_chave), App_Path() & "LOGPDV.dat")
        Catch ex As Exception
            ' A failure here only shows a message. The CF-e has already been issued, and the
            ' extrato below is still printed.
            MsgBox("Erro gravando CF-e do pedido " & número & ": " & ex.Message, vbCritical)
        Finally
            con.Close()
            conSAT.Close()
        End Try

        ' The extrato uses the same clear, write and poll sequence as before. The response file is
        ' cleared at the end, so the next command starts without a leftover response.
        ws_função = "ImprimirExtratoVenda"
        LimparLog.logEvento(PathSaiNfe)
        MeuLog.log("SAT.ImprimirExtratoVenda(" & NomeArquivoSat & ")", PathEntNfe)
        Contador = 0
        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
            Threading.Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then Exit Do
        Loop
        LerLog.log(ws_nota, PathSaiNfe)
        If Not ws_ok Then MsgBox(Xmotivo, vbCritical)
        LimparLog.logEvento(PathSaiNfe)
    End Sub

End Class
End Namespace
