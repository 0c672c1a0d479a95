Imports System.Data.OleDb
Imports System.Drawing.Printing

Namespace Pdv
''' <summary>
''' Product reports of procuraprodutos (F3 / Relatórios): price list, stock below the minimum,
''' products without stock and products sold in the period. Imprimir prints the grid.
''' </summary>
Public Class FrmRelatórios

    ''' <summary>
    ''' Runs on every showing. A report already chosen is kept, but the period always resets from
    ''' the first of the current month to today.
    ''' </summary>
    Private Sub FrmRelatórios_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Not Visible Then Exit Sub
        If cboRelatorio.SelectedIndex = -1 Then cboRelatorio.SelectedIndex = 0
        ' Today.AddDays(1 - Today.Day) goes back to day 1. For example, on the 17th it adds -16.
        dtInicial.Value = Today.AddDays(1 - Today.Day)
        dtFinal.Value = Today
    End Sub

    Private Sub cmdGerar_Click(sender As Object, e As EventArgs) Handles cmdGerar.Click
        ' The current stock is derived from three columns. The same text goes into the select list
        ' and the where clause, so both use one formula.
        Dim Estoque As String = "estoque_anterior + entradas - saídas"
        ' The report is picked by combo position. Indexes 0 to 2 need no parameters, and every
        ' other index falls to Case Else, the sold-in-period query.
        Select Case cboRelatorio.SelectedIndex
            Case 0
                Sql = "select estoque_codigo as [Código], estoque_descrição as [Descrição], estoque_tabela as [Preço] from produtos where estoque_ativo <> 0 order by estoque_descrição"
            Case 1
                Sql = "select estoque_codigo as [Código], estoque_descrição as [Descrição], " & Estoque & " as [Estoque], estoque_minimo as [Mínimo] from produtos where estoque_ativo <> 0 and " & Estoque & " < estoque_minimo order by estoque_descrição"
            Case 2
                Sql = "select estoque_codigo as [Código], estoque_descrição as [Descrição], " & Estoque & " as [Estoque] from produtos where estoque_ativo <> 0 and " & Estoque & " <= 0 order by estoque_descrição"
            Case Else
                Sql = "select pedidos.produto as [Código], produtos.estoque_descrição as [Descrição], sum(pedidos.qte) as [Quantidade], sum(pedidos.valor * pedidos.qte) as [Total] from pedidos, produtos"
                ' Rows with lançamento 0 are order headers, so only item rows are summed. The two
                ' ? placeholders are the period bounds bound below.
                Sql = Sql & " where pedidos.produto = produtos.estoque_codigo and pedidos.lançamento <> 0 and pedidos.data >= ? and pedidos.data <= ?"
                ' The best-selling product by quantity comes first. Total is price times quantity
                ' per row, summed.
                Sql = Sql & " group by pedidos.produto, produtos.estoque_descrição order by sum(pedidos.qte) desc"
        End Select
        Try
            Conexao = New OleDbConnection(ConnectionString)
            da = New OleDbDataAdapter(Sql, Conexao)
            ' Parameters are added only when the index is exactly 3. OleDb binds them by position,
            ' so the initial date must be added before the final one.
            If cboRelatorio.SelectedIndex = 3 Then
                ' Only the date part of each picker value is used.
                da.SelectCommand.Parameters.AddWithValue("@inicial", dtInicial.Value.Date)
                da.SelectCommand.Parameters.AddWithValue("@final", dtFinal.Value.Date)
            End If
            dt = New DataTable
            ' Fill opens the closed connection itself and closes it again, so no explicit Open is
            ' needed.
            da.Fill(dt)
            ' The grid columns come from the [Código]-style aliases, and each Gerar replaces the
            ' whole table.
            DataGridViewRelatorio.DataSource = dt
        Catch ex As Exception
            MsgBox("Erro gerando relatório: " & ex.Message, MsgBoxStyle.Critical)
        Finally
            Conexao.Close()
        End Try
    End Sub

    Private Sub cmdImprimir_Click(sender As Object, e As EventArgs) Handles cmdImprimir.Click
        ImprimirGrade(cboRelatorio.Text, DataGridViewRelatorio)
    End Sub

    ''' <summary>
    ''' Prints the rows of a grid as a plain list under a title, on the default printer, with a
    ''' preview first ([Caixa]VisualizarPedido = S). Also used by frmRelatorioSAT.
    ''' </summary>
    Public Shared Sub ImprimirGrade(Titulo As String, ParamArray Grades() As DataGridView)
        ' All text is built before printing. Each grid gives a header line of column titles, one
        ' line per row, and a blank separator.
        Dim Linhas As New List(Of String)
        For Each Grade In Grades
            Linhas.Add(String.Join(" | ", Grade.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText)))
            For Each Linha As DataGridViewRow In Grade.Rows
                Linhas.Add(String.Join(" | ", Linha.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.FormattedValue.ToString)))
            Next
            Linhas.Add("")
        Next
        ' Each grid always adds at least its header and blank line. Two lines per grid or fewer
        ' therefore means no data rows, for example two empty grids give 4 lines.
        If Linhas.Count <= Grades.Length * 2 Then
            MsgBox("Nada a imprimir, gerar o relatório.", MsgBoxStyle.Information)
            Exit Sub
        End If
        ' The handler captures Proxima, so it survives between PrintPage calls and each page
        ' resumes where the previous one stopped.
        Dim Proxima As Integer = 0
        Dim Documento As New PrintDocument
        Documento.DocumentName = Titulo
        AddHandler Documento.PrintPage,
            Sub(s As Object, ev As PrintPageEventArgs)
                Dim Fonte As New Font("Courier New", 9)
                Dim y As Single = ev.MarginBounds.Top
                ev.Graphics.DrawString(Titulo & "   " & Now.ToString("dd/MM/yyyy HH:mm"), New Font("Courier New", 11, FontStyle.Bold), Brushes.Black, ev.MarginBounds.Left, y)
                y += 30
                ' Lines are drawn until they run out or the next line would start at or past the
                ' bottom margin.
                Do While Proxima < Linhas.Count AndAlso y < ev.MarginBounds.Bottom
                    ev.Graphics.DrawString(Linhas(Proxima), Fonte, Brushes.Black, ev.MarginBounds.Left, y)
                    y += Fonte.GetHeight(ev.Graphics)
                    Proxima += 1
                Loop
                ev.HasMorePages = Proxima < Linhas.Count
                ' Resetting to 0 after the last page lets the same document be rendered again, for
                ' example printing from the preview after it was drawn.
                If Not ev.HasMorePages Then Proxima = 0
            End Sub
        Try
            If Fu_le_Meuini("Caixa", "VisualizarPedido", 3).Trim.ToUpper = "S" Then
                Dim Previa As New PrintPreviewDialog
                Previa.Document = Documento
                Previa.ShowDialog()
            Else
                Documento.Print()
            End If
        Catch ex As Exception
            MsgBox("Erro na impressão: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub FrmRelatórios_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub cmdSair_Click(sender As Object, e As EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub
End Class
End Namespace
