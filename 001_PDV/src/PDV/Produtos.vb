Imports System.Data.OleDb

Namespace Pdv
''' <summary>
''' Product record (F2 / Cadastro of procuraprodutos). Enter on the code loads the product; a
''' code not found is a new product. Gravar updates or inserts the row in produtos; the stock is
''' shown, not edited (it moves through entradas and saídas).
''' </summary>
Public Class Produtos
    ''' <summary>
    ''' Loads a product by code and saves it back to produtos with an insert or an update. Enter on
    ''' TxtCódigo clears the fields and fills them from the BLL lookup, and a code that is not found
    ''' leaves them blank for a new product. Gravar repeats that lookup to choose between insert and
    ''' update, so the choice does not depend on Enter having been pressed. Stock is shown as
    ''' anterior plus entradas minus saídas and is never written by the update, while an insert
    ''' starts those three columns at zero. Hiding the form clears the code and every field.
    ''' </summary>
    Dim Oprodutos As New BLL.Produtos
    ''' <summary>
    ''' Holds the last lookup result and is only read to fill the fields; cmdGravar never reads it.
    ''' </summary>
    Dim Produto As Model.Produtos

    Private Sub Produtos_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Visible Then
            TxtCódigo.Select()
        Else
            TxtCódigo.Text = ""
            LimparCampos()
        End If
    End Sub

    Private Sub LimparCampos()
        txtDescrição.Text = ""
        txtReferência.Text = ""
        txtCodBarras.Text = ""
        txtPreço.Text = "0,00"
        txtEstoque.Text = "0"
        chkAtivo.Checked = True
    End Sub

    Private Sub TxtCódigo_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtCódigo.KeyDown
        If e.KeyCode <> Keys.Enter Then Exit Sub
        e.SuppressKeyPress = True
        ' A blank code does nothing, and the fields keep what they show.
        If TxtCódigo.Text.Trim = "" Then Exit Sub
        ' Clearing before the lookup keeps a code that is not found from showing the previous
        ' product's data.
        LimparCampos()
        Produto = Oprodutos.ConsultarProdutoPorCódigo(TxtCódigo.Text.Trim)
        If Produto Is Nothing Then
            MsgBox("Produto não cadastrado, preencher os dados para incluir.", MsgBoxStyle.Information)
        Else
            txtDescrição.Text = Produto.estoque_descrição
            txtReferência.Text = Produto.estoque_referência
            txtCodBarras.Text = Produto.estoque_CodBarras
            txtPreço.Text = FormatNumber(Produto.estoque_tabela, 2)
            ' Example: anterior 10, entradas 5, saídas 3 shows "12"; "##0" shows no decimals.
            txtEstoque.Text = Format(Produto.Estoque_Anterior + Produto.entradas - Produto.Saídas, "##0")
            chkAtivo.Checked = Produto.estoque_ativo
        End If
        ' Focus goes to the description for both a found product and a new one.
        txtDescrição.Select()
    End Sub

    Private Sub cmdGravar_Click(sender As Object, e As EventArgs) Handles cmdGravar.Click
        Dim Preço As Decimal
        If TxtCódigo.Text.Trim = "" OrElse txtDescrição.Text.Trim = "" Then
            MsgBox("Preencher código e descrição do produto.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' Zero is accepted and negatives are rejected; parsing follows the current culture.
        If Not Decimal.TryParse(txtPreço.Text, Preço) OrElse Preço < 0 Then
            MsgBox("Preço inválido.", MsgBoxStyle.Critical)
            txtPreço.Select()
            Exit Sub
        End If
        ' A code that is not in produtos yet is a new product.
        Dim Incluir As Boolean = Oprodutos.ConsultarProdutoPorCódigo(TxtCódigo.Text.Trim) Is Nothing
        ' The insert also fills the stock columns and the record date, which the update leaves
        ' alone.
        If Incluir Then
            Sql = "insert into produtos (estoque_descrição, estoque_referência, estoque_codbarras, estoque_tabela, estoque_ativo, estoque_anterior, entradas, saídas, estoque_Cadastro, estoque_codigo) values (?, ?, ?, ?, ?, 0, 0, 0, ?, ?)"
        Else
            Sql = "update produtos set estoque_descrição = ?, estoque_referência = ?, estoque_codbarras = ?, estoque_tabela = ?, estoque_ativo = ? where estoque_codigo = ?"
        End If
        Try
            Conexao = New OleDbConnection(ConnectionString)
            Conexao.Open()
            cmd = New OleDbCommand(Sql, Conexao)
            ' OleDb parameters are bound by position, not by name, so the order of AddWithValue
            ' calls must follow the ? marks; @cadastro is added only for the insert, where it
            ' comes before estoque_codigo.
            cmd.Parameters.AddWithValue("@descricao", txtDescrição.Text.Trim)
            cmd.Parameters.AddWithValue("@referencia", txtReferência.Text.Trim)
            cmd.Parameters.AddWithValue("@codbarras", txtCodBarras.Text.Trim)
            cmd.Parameters.AddWithValue("@tabela", Preço)
            cmd.Parameters.AddWithValue("@ativo", chkAtivo.Checked)
            If Incluir Then cmd.Parameters.AddWithValue("@cadastro", Today)
            cmd.Parameters.AddWithValue("@codigo", TxtCódigo.Text.Trim)
            cmd.ExecuteNonQuery()
            MsgBox("Produto " & TxtCódigo.Text.Trim & " gravado.", MsgBoxStyle.Information)
        Catch ex As Exception
            MsgBox("Erro gravando produto: " & ex.Message, MsgBoxStyle.Critical)
        Finally
            Conexao.Close()
        End Try
    End Sub

    Private Sub Produtos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F5 Then cmdGravar.PerformClick()
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub cmdSair_Click(sender As Object, e As EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub
End Class
End Namespace
