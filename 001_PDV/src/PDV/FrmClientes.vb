Imports System.Data.OleDb

Namespace Pdv
''' <summary>
''' Customer record (F2 / Cadastro of ExplorarClientes). Enter on the code loads that customer;
''' an empty code, or a code not found, starts a new one. Gravar updates or inserts the row in
''' clientes.
''' </summary>
Public Class FrmClientes
    ''' <summary>
    ''' Oclientes does the lookups. Clientes holds the last record loaded with Enter, or Nothing
    ''' after a code that was not found.
    ''' </summary>
    Dim Oclientes As New BLL.Clientes
    Dim Clientes As New Model.Clientes

    Private Sub FrmClientes_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        ' Closing clears the screen, so the next showing starts with only what the caller set.
        If Visible Then
            ' A code set by the caller is kept, and its fields stay blank until Enter is pressed
            ' on the code box.
            If txtCodigoCliente.Text.Trim = "" Then NovoCliente()
        Else
            txtCodigoCliente.Text = ""
            LimparCampos()
        End If
    End Sub

    ''' <summary>
    ''' Leaves txtCodigoCliente alone, so each caller decides what code stays on screen.
    ''' </summary>
    Private Sub LimparCampos()
        txtRazaoSocial.Text = ""
        txtSobrenome.Text = ""
        txtCgcCpf.Text = ""
        txtRgInscr.Text = ""
        txtEmail.Text = ""
        txtLimiteCredito.Text = "0,00"
    End Sub

    ''' <summary>
    ''' Proposes the next code, max(CodigoCliente) + 1. A table holding codes up to 41 gives 42.
    ''' </summary>
    Private Sub NovoCliente()
        LimparCampos()
        Try
            Conexao = New OleDbConnection(ConnectionString)
            Conexao.Open()
            ' Uses the shared Conexao, cmd and MyDR. Any reader other code holds in MyDR is
            ' replaced.
            cmd = New OleDbCommand("select max(codigoCliente) as CodigoMax from clientes", Conexao)
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            ' Starts from 1, because max() over an empty table comes back as null and the line
            ' below then leaves the 1 in place.
            txtCodigoCliente.Text = 1
            If MyDR.Read AndAlso Not IsDBNull(MyDR("CodigoMax")) Then txtCodigoCliente.Text = MyDR("CodigoMax") + 1
        Catch ex As Exception
            ' If the open or the query fails, the code box keeps whatever it held before the
            ' failing step.
            MsgBox("Erro Durante Leitura da Tabela Clientes: " & ex.Message, vbCritical)
        Finally
            Conexao.Close()
        End Try
        txtRazaoSocial.Select()
    End Sub

    Private Sub txtCodigoCliente_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCodigoCliente.KeyDown
        ' Only Enter acts. SuppressKeyPress keeps the key from reaching the text box.
        If e.KeyCode <> Keys.Enter Then Exit Sub
        e.SuppressKeyPress = True
        ' Val gives 0 for an empty box, "0" or non-numeric text. In each case the typed text is
        ' replaced by the next free code.
        If Val(txtCodigoCliente.Text) = 0 Then
            NovoCliente()
            Exit Sub
        End If
        Clientes = Oclientes.ConsultarClientePorCódigo(Val(txtCodigoCliente.Text))
        ' The typed code is kept and the fields are emptied, so Gravar will insert a new customer
        ' under that code.
        If Clientes Is Nothing Then
            LimparCampos()
            MsgBox("Cliente não cadastrado, preencher os dados para incluir.", MsgBoxStyle.Information)
        Else
            txtRazaoSocial.Text = Clientes.RazaoSocial
            txtSobrenome.Text = Clientes.Sobrenome
            txtCgcCpf.Text = Clientes.CgcCpf
            txtRgInscr.Text = Clientes.Rg_inscr
            txtEmail.Text = Clientes.Email
            txtLimiteCredito.Text = FormatNumber(Clientes.LimiteCredito, 2)
        End If
        txtRazaoSocial.Select()
    End Sub

    Private Sub cmdGravar_Click(sender As Object, e As EventArgs) Handles cmdGravar.Click
        Dim Limite As Decimal
        If Val(txtCodigoCliente.Text) = 0 OrElse txtRazaoSocial.Text.Trim = "" Then
            MsgBox("Preencher código e nome do cliente.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' A blank limit counts as 0. Other text must parse as a Decimal or the save stops here.
        If Not Decimal.TryParse(If(txtLimiteCredito.Text.Trim = "", "0", txtLimiteCredito.Text), Limite) Then
            MsgBox("Limite de crédito inválido.", MsgBoxStyle.Critical)
            txtLimiteCredito.Select()
            Exit Sub
        End If
        Dim Documento As String = txtCgcCpf.Text.Trim
        ' Only the digits count, so punctuation in the document is ignored. More than 11 digits
        ' marks the customer "J", 11 or fewer (or an empty field) marks it "F".
        Dim Digitos As Integer = Documento.Count(Function(c) Char.IsDigit(c))
        ' A code that is not in clientes yet is a new customer.
        Dim Incluir As Boolean = Oclientes.ConsultarClientePorCódigo(Val(txtCodigoCliente.Text)) Is Nothing
        If Incluir Then
            ' OleDb binds "?" by position, not by the @ names. The first seven values are added in
            ' the same order for both statements, and the code is always added last.
            Sql = "insert into clientes (RazaoSocial, Sobrenome, CgcCpf, Rg_inscr, Email, LimiteCredito, Pessoa, Cadastro, CodigoCliente) values (?, ?, ?, ?, ?, ?, ?, ?, ?)"
        Else
            Sql = "update clientes set RazaoSocial = ?, Sobrenome = ?, CgcCpf = ?, Rg_inscr = ?, Email = ?, LimiteCredito = ?, Pessoa = ? where CodigoCliente = ?"
        End If
        Try
            Conexao = New OleDbConnection(ConnectionString)
            Conexao.Open()
            cmd = New OleDbCommand(Sql, Conexao)
            cmd.Parameters.AddWithValue("@razao", txtRazaoSocial.Text.Trim)
            cmd.Parameters.AddWithValue("@sobrenome", txtSobrenome.Text.Trim)
            cmd.Parameters.AddWithValue("@cgccpf", Documento)
            cmd.Parameters.AddWithValue("@rg", txtRgInscr.Text.Trim)
            cmd.Parameters.AddWithValue("@email", txtEmail.Text.Trim)
            cmd.Parameters.AddWithValue("@limite", Limite)
            cmd.Parameters.AddWithValue("@pessoa", If(Digitos > 11, "J", "F"))
            ' Cadastro is added only for the insert, whose eighth marker it fills. The update has
            ' just eight markers, ending with the code in its WHERE.
            If Incluir Then cmd.Parameters.AddWithValue("@cadastro", Today)
            cmd.Parameters.AddWithValue("@codigo", CInt(Val(txtCodigoCliente.Text)))
            cmd.ExecuteNonQuery()
            MsgBox("Cliente " & txtCodigoCliente.Text & " gravado.", MsgBoxStyle.Information)
        Catch ex As Exception
            MsgBox("Erro gravando cliente: " & ex.Message, MsgBoxStyle.Critical)
        Finally
            ' Runs even when Open fails, so the shared connection is not left open.
            Conexao.Close()
        End Try
    End Sub

    Private Sub FrmClientes_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' F5 runs the same save as the Gravar button.
        If e.KeyCode = Keys.F5 Then cmdGravar.PerformClick()
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub cmdSair_Click(sender As Object, e As EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub
End Class
End Namespace
