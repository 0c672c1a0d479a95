Imports System.Data.OleDb

Namespace Pdv
''' <summary>
''' Caixa program: receives the orders selected in the Caixa grid (F10). The grid lists the
''' formapagto rows; the amount given for each one is kept in formapagto.Valor until the
''' payment is confirmed, and cGerenciamento_de_Pagamento writes the caixa rows, the stock, the
''' status and the fiscal coupon.
''' </summary>
Public Class TelaRecebimento
    ''' <summary>
    ''' Collects the amounts given for each payment method of the orders selected in Caixa, and
    ''' enables confirmation only when they cover the total and any change fits in cash. Showing the
    ''' form zeroes every formapagto.Valor and reloads the grid. Each amount entered is written to
    ''' its formapagto row, and GridPagamento is then rerun, which reads the rows back, sums them
    ''' and recomputes the change and the button state. Confirming passes the selected order codes
    ''' to this payment object and refreshes Caixa; Sair zeroes the amounts.
    ''' </summary>
    Dim Pagamento As New cGerenciamento_de_Pagamento

    Private Sub TelaRecebimento_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Not Visible Then Exit Sub
        ' ValorTotalPedidoTelaRecebimento must already hold the orders' total before the form is
        ' shown.
        txtValorTotalFixo.Text = Format(ValorTotalPedidoTelaRecebimento, "###,##0.00")
        ' Amounts left from an earlier receipt would otherwise be counted again.
        ZerarPagamentos()
        GridPagamento()
        DataGridViewTelaRecebimento.Select()
    End Sub

    ''' <summary>
    ''' Reloads the payment grid and sums what was given. Confirming is possible only once the
    ''' amounts reach the total.
    ''' </summary>
    Public Sub GridPagamento()
        Try
            Conexao = New OleDbConnection(ConnectionString)
            ' The query returns Valor as formatted text, and the loop below turns it back into
            ' numbers with CDbl; columns 0, 1 and 2 (Recebimento, Valor, Tipo) are read by index
            ' here and in InformarValor.
            Sql = "SELECT FormaPagto.DescriçãoPagto as [Recebimento],Format(FormaPagto.Valor, '###,##0.00')as [Valor], FormaPagto.Tipo as [Tipo] From FormaPagto"
            da = New OleDbDataAdapter(Sql, Conexao)
            dt = New DataTable
            da.Fill(dt)
            DataGridViewTelaRecebimento.DataSource = dt
        Catch ex As Exception
            MsgBox("Erro Durante a Leitura da Tabela FormaPagto: " & ex.Message, MsgBoxStyle.Critical)
        Finally
            Conexao.Close()
        End Try
        Dim Recebido As Double = 0
        Dim Dinheiro As Double = 0
        For Each Linha As DataGridViewRow In DataGridViewTelaRecebimento.Rows
            If IsDBNull(Linha.Cells(1).Value) Then Continue For
            Recebido += CDbl(Linha.Cells(1).Value)
            ' Only rows of type DIN count as cash, which limits the change.
            If Trim("" & Linha.Cells(2).Value) = "DIN" Then Dinheiro += CDbl(Linha.Cells(1).Value)
        Next
        txtRecebido.Text = Format(Recebido, "###,##0.00")
        ' The received amount and the total are also kept in shared variables outside this form.
        ValortextboxRecebimento = Recebido
        ValortextboxTotalFixo = ValorTotalPedidoTelaRecebimento
        ' Change is given in cash only, so it cannot be more than the cash handed over.
        troco = Math.Round(Recebido - ValorTotalPedidoTelaRecebimento, 2)
        ' Example: total 100, card 80, cash 30 gives 110 received, change 10, cash 30, so the
        ' button is enabled; card 110 alone gives change 10 with no cash, so it stays disabled.
        cmdConfirmarPagamento.Enabled = Recebido > 0 AndAlso troco >= 0 AndAlso troco <= Dinheiro
        LabelTituloRecebido.Text = If(troco > 0, "Recebido (troco R$ " & Format(troco, "###,##0.00") & ")", "Recebido")
        ' Blue when the payment can be confirmed, red otherwise.
        txtRecebido.ForeColor = If(cmdConfirmarPagamento.Enabled, Color.Blue, Color.Red)
        LabelTituloRecebido.ForeColor = txtRecebido.ForeColor
    End Sub

    Private Sub ZerarPagamentos()
        Try
            Conexao = New OleDbConnection(ConnectionString)
            Conexao.Open()
            ' Clears every payment method, not only the ones that were used.
            cmd = New OleDbCommand("update formapagto set Valor = 0", Conexao)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Erro ao Limpar a tabela FormaPagto: " & ex.Message, vbCritical, "Erro")
        Finally
            Conexao.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Asks the amount for the chosen payment method, proposing what is still missing. Cards and
    ''' cheques also ask the number of instalments, used in the caixa note.
    ''' </summary>
    Private Sub InformarValor()
        If DataGridViewTelaRecebimento.CurrentRow Is Nothing Then Exit Sub
        ' Stops when Pagamento.VerificaFormaPagamento returns False.
        If Not Pagamento.VerificaFormaPagamento() Then Exit Sub
        Dim Forma As String = "" & DataGridViewTelaRecebimento.CurrentRow.Cells(0).Value
        Dim Tipo As String = Trim("" & DataGridViewTelaRecebimento.CurrentRow.Cells(2).Value)
        ' The current row's amount is added back because it is about to be replaced. Example:
        ' total 100 and 70 received, of which this row gives 20, proposes 100 - 70 + 20 = 50.
        Dim Falta As Double = ValorTotalPedidoTelaRecebimento - CDbl(txtRecebido.Text) + CDbl(DataGridViewTelaRecebimento.CurrentRow.Cells(1).Value)
        ' If payments already exceed the total, the proposal is zero, not negative.
        If Falta < 0 Then Falta = 0
        Dim Resposta As String = InputBox("Valor recebido em " & Forma & ":", "Recebimento", Format(Falta, "###,##0.00"))
        ' Cancelling the InputBox returns an empty string, so nothing changes.
        If Resposta = "" Then Exit Sub
        Dim Valor As Double
        ' Zero is allowed, which clears this method; parsing follows the current culture.
        If Not Double.TryParse(Resposta, Valor) OrElse Valor < 0 Then
            MsgBox("Valor inválido.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If Valor > 0 AndAlso (Tipo = "CTC" Or Tipo = "CHE") Then
            ' Reset to 1 so a count from an earlier method is not reused.
            WS_PARCELAS = 1
            FrmParcelamento.ShowDialog()
            If Tipo = "CTC" Then VezesDeParcelas = WS_PARCELAS Else VezesParcelasCheque = WS_PARCELAS
        End If
        Try
            Conexao = New OleDbConnection(ConnectionString)
            Conexao.Open()
            ' The row is matched by its description, taken from grid column 0.
            cmd = New OleDbCommand("update formapagto set Valor = ? where descriçãopagto = ?", Conexao)
            cmd.Parameters.AddWithValue("@valor", Valor)
            cmd.Parameters.AddWithValue("@descricao", Forma)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Erro ao gravar valor: " & ex.Message, MsgBoxStyle.Critical)
        Finally
            Conexao.Close()
        End Try
        ' Rereads the grid so the total received, the change and the confirm button reflect the
        ' new amount.
        GridPagamento()
    End Sub

    Private Sub DataGridViewTelaRecebimento_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewTelaRecebimento.CellDoubleClick
        ' A double click on the header row (index -1) is ignored.
        If e.RowIndex >= 0 Then InformarValor()
    End Sub

    Private Sub DataGridViewTelaRecebimento_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridViewTelaRecebimento.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Without this, Enter would also move the grid to the next row before the amount is
            ' asked.
            e.SuppressKeyPress = True
            InformarValor()
        End If
    End Sub

    Private Sub TelaRecebimento_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F5 Then
            e.Handled = True
            cmdConfirmarPagamento.PerformClick()
        End If
        If e.KeyCode = Keys.Escape Then
            e.Handled = True
            cmdSair.PerformClick()
        End If
    End Sub

    Private Sub cmdConfirmarPagamento_Click(sender As Object, e As EventArgs) Handles cmdConfirmarPagamento.Click
        Dim Pedidos As New List(Of String)
        ' Order codes come from column 0 of the rows selected in the Caixa grid.
        For Each Linha As DataGridViewRow In Caixa.DataGridView1.SelectedRows
            Pedidos.Add(CStr(Linha.Cells(0).Value))
        Next
        If Pedidos.Count = 0 Then
            MsgBox("Favor Selecionar Pedido Para Recebimento!", MsgBoxStyle.Information)
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        Pagamento.ReceberPedidos(Pedidos)
        Cursor = Cursors.Default
        ' Caixa is refreshed after this form closes, so its grid shows the orders as received.
        Me.Close()
        Caixa.Atualizar()
    End Sub

    Private Sub cmdSair_Click(sender As Object, e As EventArgs) Handles cmdSair.Click
        ' Leaving without confirming clears the amounts, so formapagto holds no partial payment.
        ZerarPagamentos()
        Me.Close()
    End Sub
End Class
End Namespace
