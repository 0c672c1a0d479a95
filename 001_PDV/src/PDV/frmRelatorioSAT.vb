Imports System.Data.OleDb

Namespace Pdv
''' <summary>
''' SAT report of frmSATExplore (Relatórios): the CF-e of the period in PedidosSAT, summed by
''' situation (Flag 0 approved, 1 rejected, 2 cancelled) and listed one by one.
''' </summary>
Public Class frmRelatorioSAT

    ''' <summary>
    ''' Each time the form is shown, the period resets to the first of the current month through
    ''' today and the report is rebuilt. Hiding the form does nothing.
    ''' </summary>
    Private Sub frmRelatorioSAT_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Not Visible Then Exit Sub
        ' On the 17th, for example, Today.Day is 17, so AddDays(-16) gives the 1st of the month.
        dtInicial.Value = Today.AddDays(1 - Today.Day)
        dtFinal.Value = Today
        Gerar()
    End Sub

    Private Sub Gerar()
        ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
        Try
            ' OleDb binds the ? placeholders by position, not by name, so the start date must be
            ' added before the end date. Both bounds are whole dates, from .Date.
            Dim daResumo As New OleDbDataAdapter("select Flag, count(*) as Cupons, sum(Valor) as Total from PedidosSAT where Data >= ? and Data <= ? group by Flag order by Flag", ConexaoSAT)
            daResumo.SelectCommand.Parameters.AddWithValue("@inicial", dtInicial.Value.Date)
            daResumo.SelectCommand.Parameters.AddWithValue("@final", dtFinal.Value.Date)
            Dim Resumo As New DataTable
            daResumo.Fill(Resumo)
            ' Situação is added after Fill and set from Flag. A Flag other than 0, 1 or 2 leaves
            ' it empty.
            Resumo.Columns.Add("Situação")
            For Each Linha As DataRow In Resumo.Rows
                Select Case Linha("Flag").ToString
                    Case "0" : Linha("Situação") = "Aprovados"
                    Case "1" : Linha("Situação") = "Rejeitados"
                    Case "2" : Linha("Situação") = "Cancelados"
                End Select
            Next
            DataGridViewResumo.DataSource = Resumo
            ' N2 shows each total with two decimal places.
            DataGridViewResumo.Columns("Total").DefaultCellStyle.Format = "N2"

            ' The list uses the same period and parameter order as the summary, so its rows add up
            ' to the summary's counts.
            Dim daCupons As New OleDbDataAdapter("select Pedido, Data, Flag, nCFe, Chave, Valor from PedidosSAT where Data >= ? and Data <= ? order by Data, Pedido", ConexaoSAT)
            daCupons.SelectCommand.Parameters.AddWithValue("@inicial", dtInicial.Value.Date)
            daCupons.SelectCommand.Parameters.AddWithValue("@final", dtFinal.Value.Date)
            Dim Cupons As New DataTable
            daCupons.Fill(Cupons)
            DataGridViewCupons.DataSource = Cupons
        Catch ex As Exception
            MsgBox("Erro na leitura dos registros SAT: " & ex.Message, MsgBoxStyle.Critical)
        Finally
            ' Fill opens and closes a closed connection itself. This Close still runs if a query
            ' fails.
            ConexaoSAT.Close()
        End Try
    End Sub

    Private Sub cmdGerar_Click(sender As Object, e As EventArgs) Handles cmdGerar.Click
        Gerar()
    End Sub

    Private Sub cmdImprimir_Click(sender As Object, e As EventArgs) Handles cmdImprimir.Click
        ' The title carries the chosen period, and both grids go into one printout.
        FrmRelatórios.ImprimirGrade("Relatório S@T-CFe " & dtInicial.Value.ToShortDateString & " a " & dtFinal.Value.ToShortDateString, DataGridViewResumo, DataGridViewCupons)
    End Sub

    Private Sub frmRelatorioSAT_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub cmdSair_Click(sender As Object, e As EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub
End Class
End Namespace
