Imports System.Data.OleDb

Namespace Pdv
''' <summary>
''' Receipts of the period summed by payment method (F11 of frmProcurarPedido): one line per
''' Recebimento and DC of caixa, with the count and the total, and the net of the period.
''' </summary>
Public Class ResumoRecebimentos

    ''' <summary>
    ''' Sums the caixa rows between two dates by Recebimento and DC, shows the counts and totals in
    ''' the grid, and puts the net in the label. Each time the form becomes visible both dates reset
    ''' to today and the summary runs; Atualizar reruns it with the chosen dates. Rows whose DC is
    ''' "D" are subtracted, every other DC is added, and null totals are skipped.
    ''' </summary>
    Private Sub ResumoRecebimentos_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Not Visible Then Exit Sub
        dtInicial.Value = Today
        dtFinal.Value = Today
        Resumir()
    End Sub

    Private Sub Resumir()
        Dim Total As Decimal = 0
        Try
            Conexao = New OleDbConnection(ConnectionString)
            Sql = "select Recebimento, DC, count(*) as Qtde, sum(valor) as Total from caixa where data >= ? and data <= ? group by Recebimento, DC order by DC, Recebimento"
            da = New OleDbDataAdapter(Sql, Conexao)
            da.SelectCommand.Parameters.AddWithValue("@inicial", dtInicial.Value.Date)
            da.SelectCommand.Parameters.AddWithValue("@final", dtFinal.Value.Date)
            dt = New DataTable
            da.Fill(dt)
            DataGridViewResumo.DataSource = dt
            For Each Linha As DataRow In dt.Rows
                If IsDBNull(Linha("Total")) Then Continue For
                ' Example: one C group totalling 150 and one D group totalling 40 give a net of
                ' 110.
                If "" & Linha("DC") = "D" Then Total -= Linha("Total") Else Total += Linha("Total")
            Next
        Catch ex As Exception
            MsgBox("Erro Durante a Leitura da Tabela Caixa: " & ex.Message, MsgBoxStyle.Critical)
        Finally
            Conexao.Close()
        End Try
        ' The label is set even after an error, showing whatever was summed before the failure, or
        ' zero.
        lblTotal.Text = "Saldo do período R$ " & FormatNumber(Total, 2)
    End Sub

    Private Sub cmdAtualizar_Click(sender As Object, e As EventArgs) Handles cmdAtualizar.Click
        Resumir()
    End Sub

    Private Sub ResumoRecebimentos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub cmdSair_Click(sender As Object, e As EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub
End Class
End Namespace
