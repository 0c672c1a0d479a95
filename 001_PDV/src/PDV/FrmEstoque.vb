Imports System.Data.OleDb

Namespace Pdv
''' <summary>
''' Stock transfer (Transferência on the sale screen): the quantity leaves this company's stock
''' (saídas) and enters the chosen company's stock (entradas), both in produtos.
''' </summary>
Public Class FrmEstoque
    ''' <summary>
    ''' Looks up products in this company's own database.
    ''' </summary>
    Dim Oprodutos As New BLL.Produtos

    ''' <summary>
    ''' The destination list is rebuilt on each showing, from Empresas minus the current company.
    ''' </summary>
    Private Sub FrmEstoque_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Not Visible Then Exit Sub
        Dim Destinos = FrmConsultaEstoque.Empresas()
        ' Select() gives a separate array of rows, which lets rows be removed from Destinos.Rows
        ' during the loop.
        For Each Empresa As DataRow In Destinos.Select()
            ' Paths are compared without regard to case, so the current database is dropped
            ' however its letters are cased.
            If ("" & Empresa("bancodedados")).ToUpper = ("" & BancoDeDados).ToUpper Then Destinos.Rows.Remove(Empresa)
        Next
        ' With ValueMember set to bancodedados, SelectedValue is the destination database path.
        cboEmpresa.DisplayMember = "fantasia"
        cboEmpresa.ValueMember = "bancodedados"
        cboEmpresa.DataSource = Destinos
        txtCodigo.Select()
    End Sub

    Private Sub txtCodigo_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCodigo.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        e.SuppressKeyPress = True
        Dim Produto As Model.Produtos = Oprodutos.ConsultarProdutoPorCódigo(txtCodigo.Text.Trim)
        If Produto Is Nothing Then
            MsgBox("Produto não localizado.", MsgBoxStyle.Critical)
            lblDescrição.Text = ""
            lblEstoque.Text = ""
            Exit Sub
        End If
        lblDescrição.Text = Produto.estoque_descrição
        ' Stock is shown without decimals.
        lblEstoque.Text = Format(Produto.Estoque_Anterior + Produto.entradas - Produto.Saídas, "##0")
        txtQtde.Select()
    End Sub

    Private Sub cmdTransferir_Click(sender As Object, e As EventArgs) Handles cmdTransferir.Click
        Dim Qtde As Decimal
        ' A filled description is the sign that Enter loaded a product.
        If lblDescrição.Text = "" Then
            MsgBox("Informar o produto e teclar ENTER.", MsgBoxStyle.Critical)
            txtCodigo.Select()
            Exit Sub
        End If
        ' The quantity must parse and be greater than zero.
        If Not Decimal.TryParse(txtQtde.Text, Qtde) OrElse Qtde <= 0 Then
            MsgBox("Quantidade inválida.", MsgBoxStyle.Critical)
            txtQtde.Select()
            Exit Sub
        End If
        If cboEmpresa.SelectedIndex = -1 Then
            MsgBox("Selecionar a empresa de destino.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        Dim Destino As String = "" & cboEmpresa.SelectedValue
        ' DBNull covers a missing database file, a missing product, a null stock column and a read
        ' error.
        If IsDBNull(FrmConsultaEstoque.EstoqueNaEmpresa(Destino, txtCodigo.Text.Trim)) Then
            MsgBox("Produto não cadastrado na empresa de destino.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If MsgBox("Confirma transferência de " & Qtde & " de " & lblDescrição.Text & " para " & cboEmpresa.Text & " ?", vbQuestion + vbYesNo) = vbNo Then Exit Sub
        Try
            ' This company's saídas is updated before the destination's entradas. An exception
            ' from either skips the log and success message and goes to the Catch.
            Movimentar(ConnectionString, "saídas", Qtde)
            Movimentar("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Destino & ";User Id=admin;Password=;", "entradas", Qtde)
            ' The transfer is logged only after both updates return.
            log(Now & " Transferência produto " & txtCodigo.Text.Trim & " qtde " & Qtde & " para " & cboEmpresa.Text, App_Path() & "LOGPDV.dat")
            MsgBox("Transferência concluída.", MsgBoxStyle.Information)
        Catch ex As Exception
            MsgBox("Erro na transferência: " & ex.Message, MsgBoxStyle.Critical)
        End Try
        ' The screen is cleared whether or not the transfer succeeded.
        txtCodigo.Text = ""
        txtQtde.Text = ""
        lblDescrição.Text = ""
        lblEstoque.Text = ""
        txtCodigo.Select()
    End Sub

    ''' <summary>Adds Qtde to the saídas or entradas column of the product in one database.</summary>
    Private Sub Movimentar(Conexão As String, Coluna As String, Qtde As Decimal)
        ' The column name is concatenated into the SQL and is only "saídas" or "entradas" here.
        ' The quantity and code are bound in marker order, so saídas 7 plus a quantity of 3
        ' becomes 10.
        Dim con As New OleDbConnection(Conexão)
        Try
            con.Open()
            Dim Atualizar As New OleDbCommand("update produtos set " & Coluna & " = " & Coluna & " + ? where estoque_codigo = ?", con)
            Atualizar.Parameters.AddWithValue("@qtde", Qtde)
            Atualizar.Parameters.AddWithValue("@codigo", txtCodigo.Text.Trim)
            ' A code that is absent updates no rows and raises no error.
            Atualizar.ExecuteNonQuery()
        Finally
            ' Closes the connection even on failure, while the exception still reaches
            ' cmdTransferir's Catch.
            con.Close()
        End Try
    End Sub

    Private Sub FrmEstoque_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub cmdSair_Click(sender As Object, e As EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub
End Class
End Namespace
