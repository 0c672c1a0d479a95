' Looks up a customer by the numeric code typed in a small form and shows the result on the main
' form's Label10. Escape closes the form. Enter loads the customer, stores the code in the shared
' ws_codcli and closes the form. The label then shows the customer's name, or the credit left once
' open withdrawals are subtracted, depending on a setting. When Cantina is set, the handler goes
' on after Close to read the customer's balance from a second database and rewrites the label as
' the shortened name plus that balance.
Namespace Pdv
Public Class FrmCodCliente
    Dim oClientes As New BLL.Clientes
    Dim Clientes As New Model.Clientes
    Dim oRetira As New BLL.Retira
    Dim Retira As New Model.Retira

    Private Sub txtCodCli_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodCli.KeyPress
        SoNumeros(Asc(e.KeyChar))
    End Sub

    Public Sub txtCodCli_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCodCli.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Leaves the box holding 0, not a partial code, when the form closes on Escape.
            txtCodCli.Text = 0
            Me.Close()
        End If
        If e.KeyCode = Keys.Enter Then
            Clientes = oClientes.ConsultarClientePorCódigo(txtCodCli.Text)
            If Clientes Is Nothing Then
                MsgBox("Cliente não localizado.", MsgBoxStyle.Information)
                ' An unknown code returns here, so ws_codcli stays unchanged, the form stays open
                ' and focus does not move back to the product box.
                Exit Sub
            Else
                ' The setting is trimmed and upper-cased, so "s" or " S " also selects the
                ' credit-limit path. Any other value shows only the name.
                If Fu_le_Meuini("PDV", "VerificarLimiteDeCredito", 3).Trim.ToUpper = "S" Then
                    VerificarLimiteRetiradoCliente(txtCodCli.Text)
                Else
                    FrmPrincipal.Label10.Text = Clientes.RazaoSocial
                End If

            End If
            ' Set only after a customer was found.
            ws_codcli = Me.txtCodCli.Text
            ' Close does not end this handler: the balance lookup below still runs.
            Me.Close()
            If Cantina = True Then 'pega o saldo do cliente
                Try
                    Saldo = 0
                    ' Sums every credit row of the customer. With no rows the sum is NULL, which
                    ' is handled below.
                    MySql = " select sum(saldo) as saldo from creditos where a_rgm = ?"
                    conexaoCantina = New OleDb.OleDbConnection(ConnectionStringSaldo)

                    cmd = New OleDb.OleDbCommand(MySql, conexaoCantina)
                    cmd.Parameters.AddWithValue("@a_rgm", ws_codcli)
                    If conexaoCantina.State = ConnectionState.Closed Then
                        conexaoCantina.Open()
                    End If

                    MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                    If MyDR.Read Then

                        If IsDBNull(MyDR.Item("saldo")) Then
                            MsgBox("Atenção! Cliente não possui saldo.", MsgBoxStyle.Critical)
                            MeuLog.log(String.Format(Now & " - PDV cliente nao tem saldo  " & ws_codcli), App_Path() & "LOGPDV.dat")
                        Else
                            ' Example: a sum of 12.5 sets Saldo to 12.5, and the label reads the
                            ' first 24 characters of the name, then " R$ " and 12.50 in the
                            ' current number format.
                            If MyDR.Item("saldo") > 0 Then
                                Saldo = MyDR.Item("saldo")

                                FrmPrincipal.Label10.Text = Mid(Clientes.RazaoSocial, 1, 24) & " R$ " & FormatNumber(Saldo, 2)
                                MeuLog.log(String.Format(Now & " - PDV Saldo do cliente " & ws_codcli & " na identificação:  " & Saldo), App_Path() & "LOGPDV.dat")
                            Else

                                MsgBox("Atenção! Cliente não possui saldo.", MsgBoxStyle.Critical)
                                MeuLog.log(String.Format(Now & " - PDV cliente nao tem saldo  " & ws_codcli), App_Path() & "LOGPDV.dat")
                            End If
                        End If

                        ' Runs after both branches, so a customer without balance is still shown
                        ' with R$ 0.00.
                        FrmPrincipal.Label10.Text = Mid(Clientes.RazaoSocial, 1, 24) & " R$ " & FormatNumber(Saldo, 2)
                    End If



                Catch ex As Exception
                    MsgBox("Atenção, Erro ao conectar banco de dados Cantina no servidor, Saldo não verificado. " & Err.Description, MsgBoxStyle.Critical)
                    MeuLog.log(String.Format(Now & " - PDV Erro na leitura do saldo cliente: " & ws_codcli & " " & Err.Description), App_Path() & "LOGPDV.dat")
                    ' On any failure the balance is taken as zero.
                    Saldo = 0
                Finally
                    If MyDR IsNot Nothing AndAlso Not MyDR.IsClosed Then MyDR.Close()
                    If conexaoCantina IsNot Nothing AndAlso conexaoCantina.State = ConnectionState.Open Then conexaoCantina.Close()
                End Try
            End If


        End If
        FrmPrincipal.TxtCódigoProduto.Focus()
    End Sub


    Sub VerificarLimiteRetiradoCliente(ByVal codcli As String)
        ' ExplorarClientes calls this too: the limit and the name are those of codcli.
        Clientes = oClientes.ConsultarClientePorCódigo(codcli)
        ' Only rows whose flag is not 'P' count toward the total owed, each as qte times valor.
        MySql = " select sum(qte*valor) as total from retirada where flag<>'P' and  cliente= ?"
        MySql = MySql & ""
        Conexao = New System.Data.OleDb.OleDbConnection(ConnectionString)
        cmd = New OleDb.OleDbCommand(MySql, Conexao)
        cmd.Parameters.AddWithValue("@cliente", codcli)

        Try
            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.Read Then

                ' With no open withdrawals the sum is NULL: the whole limit is left.
                If IsDBNull(MyDR.Item("total")) Then
                    FrmPrincipal.Label10.Text = Clientes.RazaoSocial & " R$ " & Clientes.LimiteCredito
                Else
                    ' Example: with a limit of 500, a total of 620 gives the warning and leaves
                    ' the label as it was. A total of 200 shows the name with R$ 300.
                    If MyDR.Item("total") > Clientes.LimiteCredito Then
                        MsgBox("Atenção! Cliente atingiu limite de crédito: " & Clientes.LimiteCredito, MsgBoxStyle.Critical)
                    Else
                        FrmPrincipal.Label10.Text = Clientes.RazaoSocial & " R$ " & Clientes.LimiteCredito - MyDR.Item("total")

                    End If
                End If
            End If


        Catch ex As Exception
            MsgBox("Erro verificando total de retiras: " & Err.Description)

        Finally
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try
    End Sub
    Private Sub txtCodCli_TextChanged(sender As Object, e As EventArgs) Handles txtCodCli.TextChanged

    End Sub

    Private Sub FrmCodCliente_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub txtCodCli_HideSelectionChanged(sender As Object, e As EventArgs) Handles txtCodCli.HideSelectionChanged

    End Sub

    Private Sub txtCodCli_Layout(sender As Object, e As LayoutEventArgs) Handles txtCodCli.Layout

    End Sub
End Class
End Namespace
