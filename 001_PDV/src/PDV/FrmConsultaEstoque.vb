Imports System.Data.OleDb

Namespace Pdv
''' <summary>
''' Stock of the product chosen in procuraprodutos in every store: one line per company of
''' Empresa.mdb, read from that company's database (bancodedados).
''' </summary>
Public Class FrmConsultaEstoque

    ''' <summary>
    ''' Runs on every showing and reads the product from the row selected in procuraprodutos.
    ''' </summary>
    Private Sub FrmConsultaEstoque_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Not Visible Then Exit Sub
        Dim Grade = procuraprodutos.DataGridViewProcuraProduto
        If Grade.SelectedRows.Count = 0 Then
            MsgBox("Selecionar produto para pesquisa.", MsgBoxStyle.Information)
            ' Close is posted with BeginInvoke, so it runs after this show handler returns rather
            ' than inside it.
            BeginInvoke(New MethodInvoker(AddressOf Close))
            Exit Sub
        End If
        ' Concatenating with "" turns a null cell into empty text.
        Dim Código As String = "" & Grade.SelectedRows(0).Cells(0).Value
        lblProduto.Text = Código & " - " & Grade.SelectedRows(0).Cells("Descrição").Value
        Dim Lojas As New DataTable
        Lojas.Columns.Add("Loja")
        ' The Estoque column takes DBNull for stores whose stock could not be read, and those rows
        ' show a blank cell.
        Lojas.Columns.Add("Estoque", GetType(Decimal))
        ' One line per company in Empresas order, the current store included.
        For Each Empresa As DataRow In Empresas().Rows
            Dim Estoque As Object = EstoqueNaEmpresa("" & Empresa("bancodedados"), Código)
            Lojas.Rows.Add("" & Empresa("fantasia"), Estoque)
        Next
        DataGridViewEstoque.DataSource = Lojas
    End Sub

    ''' <summary>The companies of Empresa.mdb with their databases.</summary>
    Public Shared Function Empresas() As DataTable
        Dim Tabela As New DataTable
        ' Empresa.mdb is read from the App_Path folder through the Jet 4.0 provider.
        Dim con As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & App_Path() & "Empresa.mdb;User Id=admin;Password=;")
        Try
            Dim daEmpresa As New OleDbDataAdapter("select código, fantasia, bancodedados from empresa order by código", con)
            ' Fill opens and closes the connection itself. After an error the table comes back
            ' empty or partly filled.
            daEmpresa.Fill(Tabela)
        Catch ex As Exception
            MsgBox("Erro Durante Leitura da Tabela Empresa: " & ex.Message, MsgBoxStyle.Critical)
        Finally
            con.Close()
        End Try
        Return Tabela
    End Function

    ''' <summary>
    ''' Stock (estoque_anterior + entradas - saídas) of the product in the database given, or
    ''' DBNull when the database or the product is not there.
    ''' </summary>
    Public Shared Function EstoqueNaEmpresa(Banco As String, Código As String) As Object
        ' A blank or missing database path returns DBNull without trying to connect.
        If Banco = "" OrElse Not IO.File.Exists(Banco) Then Return DBNull.Value
        Dim con As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Banco & ";User Id=admin;Password=;")
        Try
            con.Open()
            Dim Consulta As New OleDbCommand("select estoque_anterior + entradas - saídas as Estoque from produtos where estoque_codigo = ?", con)
            Consulta.Parameters.AddWithValue("@codigo", Código)
            Dim Leitor = Consulta.ExecuteReader()
            ' For example, 10 + 5 - 3 gives 12. No row, or a null in any of the three columns,
            ' falls through to DBNull.
            If Leitor.Read AndAlso Not IsDBNull(Leitor("Estoque")) Then Return CDec(Leitor("Estoque"))
        Catch ex As Exception
            ' Errors are logged, not shown, so one unreadable store does not interrupt the others.
            log(Now & " - Estoque da loja " & Banco & " não lido: " & ex.Message, App_Path() & "LOGPDV.dat")
        Finally
            ' Also runs on the Return inside Try, so the connection is closed on every path.
            con.Close()
        End Try
        Return DBNull.Value
    End Function

    Private Sub FrmConsultaEstoque_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub cmdSair_Click(sender As Object, e As EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub
End Class
End Namespace
