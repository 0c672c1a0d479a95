' Lets the operator search the client list and pick a client or open one. ExibirClientes reads
' every client, with address, phone and status, into the shared table dt through OleDb. It then
' binds a name-filtered, sorted DataView of that table to the grid. Typing in Palavra rebuilds the
' view, sorting by the column in ws_ordem, which CmbClassificar sets. Double click or Enter runs
' VerificarCliente, which updates the main form's client label and the credit or balance checks,
' then stores the code in ws_codcli and closes the form. F2 and the buttons open the client,
' statement or external program for the selected row instead.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports System.Windows.Forms

Namespace Pdv
Public Class ExplorarClientes


    ''' <summary>
    ''' Column name used as the DataView sort in Palavra_TextChanged, so it must name a column of
    ''' dt; ExibirClientes resets it to Nome on every reload.
    ''' </summary>
    Public ws_ordem As String
    ''' <summary>
    ''' Looks up one client by code for VerificarCliente; the Clientes field below holds its last
    ''' result.
    ''' </summary>
    Dim Oclientes As New Pdv.BLL.Clientes
    Dim Clientes As New Pdv.Model.Clientes

    ''' <summary>
    ''' Escape closes the form. F2 opens the client form for the selected row, or empty when no row
    ''' is selected. F4 needs a selected row and then launches the external program in the
    ''' application folder.
    ''' </summary>
    Private Sub ExplorarClientes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
        If e.KeyCode = Keys.F2 Then

            If DataGridViewClientes.SelectedRows.Count = 0 Then
                FrmClientes.ShowDialog()
                Exit Sub
            End If


            ' Loops over the grid rows but always reads SelectedRows(0); a row whose first cell,
            ' the code, is 0 is skipped.
            For Each linha In DataGridViewClientes.Rows


                If linha.selected = True Then


                    If Not DataGridViewClientes.SelectedRows(0).Cells(0).Value = 0 Then

                        VerificarCliente(DataGridViewClientes.SelectedRows(0).Cells(0).Value)
                        FrmClientes.txtCodigoCliente.Enabled = True
                        FrmClientes.txtCodigoCliente.Text = DataGridViewClientes.SelectedRows(0).Cells(0).Value
                        FrmClientes.txtCodigoCliente.Select()
                        ' The queued Enter is handled by the message loop after ShowDialog opens
                        ' the form, with the code box already selected above.
                        SendKeys.Send("{ENTER}")
                        FrmClientes.ShowDialog()

                    End If

                End If

            Next

        End If

        If e.KeyCode = Keys.F4 Then
            If DataGridViewClientes.SelectedRows.Count = 0 Then
                MsgBox("Selecionar Cliente.", MsgBoxStyle.Critical)
                Exit Sub
            End If
            ' The program runs only if the file exists; Shell starts it and returns without
            ' waiting.
            If File.Exists(CaixaModulo.App_Path() + "\retira.ex") Then
                Shell(CaixaModulo.App_Path() + "\retira.ex")
            End If
        End If
    End Sub

    Private Sub ExplorarClientes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The statement button is shown only in cantina mode.
        If Cantina Then
            Button4.Visible = True
        End If
        ExibirClientes()
    End Sub


    Private Sub CmbClassificar_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbClassificar.SelectedIndexChanged
        ' Maps the chosen caption to the column that orders the grid. The new order appears on the
        ' next keystroke in Palavra, not at once. The last two cases reread the configured
        ' captions from the ini file, so each caption is also the sort column.
        Select Case CmbClassificar.SelectedItem.ToString

            Case "CNPJ/CPF"
                ws_ordem = "CNPJ"
            Case "e-mail"
                ws_ordem = "email"
            Case "Empresa/Nome"
                ws_ordem = "Nome"

            Case "Endereço"
                ws_ordem = "Rua"

            Case "Cidade"
                ws_ordem = "Cidade"

            Case "Estado"
                ws_ordem = "UF"


            Case "Fantasia/Sobrenome"
                ws_ordem = "Sobrenome"
            Case "I.E./RG"
                ws_ordem = "RG_Inscr"

            Case "Palavra"
                ws_ordem = "Nome"

            Case "Telefone"
                ws_ordem = "telefone"

            Case "Observações"
                ws_ordem = "Anotações"

            Case Trim(Fu_le_Meuini("Clientes", "Parametro1", 50))
                ws_ordem = Trim(Fu_le_Meuini("Clientes", "Parametro1", 50))

            Case Trim(Fu_le_Meuini("Clientes", "Parametro2", 50))
                ws_ordem = Trim(Fu_le_Meuini("Clientes", "Parametro2", 50))


        End Select
        ' Returns focus to the search box so typing can continue at once.
        Palavra.Focus()
    End Sub
    Private Sub DataGridViewClientes_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewClientes.CellDoubleClick
        ' Checks the client and updates the main form, then hands the code back through ws_codcli
        ' before closing.
        VerificarCliente(DataGridViewClientes.SelectedRows(0).Cells("código").Value)
        ws_codcli = DataGridViewClientes.SelectedRows(0).Cells("código").Value
        Close()
    End Sub
    ''' <summary>
    ''' Loads the client, warns when the suframa field holds BLOQUEADO or INATIVO, and rewrites
    ''' FrmPrincipal.Label10. Example: RazaoSocial ACME with LimiteCredito 500 gives "ACME Limite:
    ''' 500". In cantina mode the label is replaced by the first 26 characters of the name, then R$,
    ''' then the balance from ConferirSaldo, which is also stored in PdvModulo.Saldo.
    ''' </summary>
    Private Sub VerificarCliente(ByVal código As Double)

        Clientes = Oclientes.ConsultarClientePorCódigo(código)


        ' Nothing means no client has that code; the label update and the checks below are
        ' skipped.
        If Clientes Is Nothing Then
            MsgBox("Cliente não localizado.", vbCritical)
            Exit Sub
        End If


        If Clientes.suframa.Trim.ToUpper = "BLOQUEADO" Or Clientes.suframa.Trim.ToUpper = "INATIVO" Then
            MsgBox("Atenção! " + Clientes.suframa, vbInformation)
        End If

        If Clientes.LimiteCredito > 0 Then
            FrmPrincipal.Label10.Text = Clientes.RazaoSocial & " Limite: " & Clientes.LimiteCredito
        Else
            FrmPrincipal.Label10.Text = Clientes.RazaoSocial
        End If

        ' The credit limit check runs only when the ini key verificarLimiteDeCredito, trimmed,
        ' equals S in either case.
        If Fu_le_Meuini("PDV", "verificarLimiteDeCredito", 3).Trim.ToUpper = "S" Then FrmCodCliente.VerificarLimiteRetiradoCliente(código)

        If PdvModulo.Cantina Then
            PdvModulo.Saldo = ConferirSaldo(código)

            FrmPrincipal.Label10.Text = Mid(Clientes.RazaoSocial, 1, 26) + " R$ " + FormatNumber(PdvModulo.Saldo)
        End If


    End Sub
    Private Sub ExibirClientes()

        ' Each call opens a new connection and refills dt, so the Button3 reload replaces the
        ' previous table completely.
        CaixaModulo.Conexao = New OleDbConnection(ConnectionString)
        MySql = "SELECT clientes.codigoCliente as Código ,clientes.RazaoSocial as Nome,Enderecos.Rua,enderecos.complemento as Complemento,Enderecos.numero,Enderecos.bairro"
        MySql += ",Enderecos.cidade,Enderecos.Estado as UF,Enderecos.cep,clientes.email,clientes.situação,situação.sit_descrição ,clientes.Anotações "
        MySql += ",(select min(Telefone) from Telefones where Telefones.CodCli = clientes.CodigoCliente) as Telefone "
        ' The LEFT JOINs keep clients with no address or status, and a client with several
        ' addresses gives one row per address. Telefone is the lowest of the client's phone
        ' numbers.
        MySql += " fROM(Clientes LEFT JOIN Enderecos On Clientes.CodigoCliente = Enderecos.CodCli) "
        ' int() turns the stored situação into a number so it can match sit_codigo.
        MySql += " Left JOIN situação ON int(Clientes.situação) = situação.sit_codigo "
        ws_ordem = "Nome"

        dt = New DataTable
        da = New OleDbDataAdapter(MySql, Conexao)

        da.Fill(dt)
        Dim ws_filter As String
        ' Quotes are doubled for DataView filter syntax, so typing O'Neil gives Nome Like
        ' '%O''Neil%'. Palavra_TextChanged rebuilds the same filter.
        ws_filter = "Nome Like '%" + Palavra.Text.Replace("'", "''") + "%'"
        ' OriginalRows shows the rows as they were loaded; this first view is sorted by Nome.
        Dim dv As New DataView(dt, ws_filter, " Nome ASC", DataViewRowState.OriginalRows)
        DataGridViewClientes.DataSource = dv
        DataGridViewClientes.GridColor = Color.Red
        DataGridViewClientes.CellBorderStyle = DataGridViewCellBorderStyle.None
        DataGridViewClientes.BackgroundColor = Color.LightGray

        DataGridViewClientes.DefaultCellStyle.SelectionBackColor = Color.Green
        DataGridViewClientes.DefaultCellStyle.SelectionForeColor = Color.Yellow
        DataGridViewClientes.DefaultCellStyle.WrapMode = DataGridViewTriState.True

        DataGridViewClientes.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        DataGridViewClientes.AllowUserToResizeColumns = False
        DataGridViewClientes.RowsDefaultCellStyle.BackColor = Color.Bisque
        DataGridViewClientes.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige
        ' define larguras padrão
        DataGridViewClientes.Columns("código").Width = 50
        ' Each lookup needs a column name produced by the SQL aliases; if an alias changes, the
        ' lookup returns Nothing and setting Width throws.
        DataGridViewClientes.Columns("Nome").Width = 300
        DataGridViewClientes.Columns("Rua").Width = 150
        DataGridViewClientes.Columns("Complemento").Width = 80
        DataGridViewClientes.Columns("Bairro").Width = 80
        DataGridViewClientes.Columns("Numero").Width = 60
        DataGridViewClientes.Columns("Cidade").Width = 80
        DataGridViewClientes.Columns("UF").Width = 40
        DataGridViewClientes.Columns("Cep").Width = 60
        DataGridViewClientes.Columns("email").Width = 200
        DataGridViewClientes.Columns("situação").Width = 100
        DataGridViewClientes.Columns("Anotações").Width = 150
        DataGridViewClientes.RowHeadersVisible = False

        Me.Cursor = Cursors.Default
        CmbClassificar.Items.Clear()

        ' A caption changes the sort only if it matches a Case label in
        ' CmbClassificar_SelectedIndexChanged.
        CmbClassificar.Items.Add("Empresa/Nome")
        CmbClassificar.Items.Add("Endereço")
        CmbClassificar.Items.Add("Cidade")
        CmbClassificar.Items.Add("Estado")
        CmbClassificar.Items.Add("Palavra")
        CmbClassificar.Items.Add("Telefone")
        CmbClassificar.Items.Add("Observações")

        ' When Parametro1 is configured, both configured captions are offered; otherwise the
        ' literal placeholder captions are added.
        If Trim(Fu_le_Meuini("Clientes", "Parametro1", 50)) <> "" Then
            CmbClassificar.Items.Add(Trim(Fu_le_Meuini("Clientes", "Parametro1", 50)))
            CmbClassificar.Items.Add(Trim(Fu_le_Meuini("Clientes", "Parametro2", 50)))
        Else
            CmbClassificar.Items.Add("Parametro1")
            CmbClassificar.Items.Add("Parametro2")
        End If

        CmbClassificar.Text = "Empresa/Nome"

    End Sub

    Private Sub Palavra_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Palavra.TextChanged
        Dim ws_filter As String
        ws_filter = "nome Like '%" + Palavra.Text.Replace("'", "''") + "%'"
        ' The filter is always on the name column; ws_ordem chooses only the sort order.
        Dim dv As New DataView(dt, ws_filter, ws_ordem + " ASC", DataViewRowState.OriginalRows)
        DataGridViewClientes.DataSource = dv
    End Sub
    Private Sub DataGridViewClientes_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewClientes.CellContentClick

    End Sub

    Private Sub DataGridViewClientes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataGridViewClientes.KeyPress

    End Sub

    ''' <summary>
    ''' Opens the client form empty when no row is selected or the selected code is 0. Otherwise it
    ''' preloads the selected code and stops after the first selected row.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If DataGridViewClientes.SelectedRows.Count = 0 Then
            FrmClientes.ShowDialog()
            Exit Sub
        End If

        If DataGridViewClientes.SelectedRows(0).Cells(0).Value = 0 Then
            FrmClientes.ShowDialog()
            Exit Sub
        End If

        For Each linha In DataGridViewClientes.Rows


            If linha.selected = True Then


                If Not DataGridViewClientes.SelectedRows(0).Cells(0).Value = 0 Then
                    FrmClientes.txtCodigoCliente.Enabled = True
                    FrmClientes.txtCodigoCliente.Text = DataGridViewClientes.SelectedRows(0).Cells(0).Value
                    FrmClientes.txtCodigoCliente.Select()
                    SendKeys.Send("{ENTER}")
                    FrmClientes.ShowDialog()
                    Exit For
                End If

            End If

        Next


    End Sub

    Private Sub DataGridViewClientes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridViewClientes.KeyDown

        ' A filter that leaves no rows leaves nothing to choose.
        If e.KeyCode = Keys.Enter AndAlso DataGridViewClientes.SelectedRows.Count > 0 Then

            VerificarCliente(DataGridViewClientes.SelectedRows(0).Cells("código").Value)

            ' Replaces any limit or balance text that VerificarCliente just wrote with the grid's
            ' name column.
            FrmPrincipal.Label10.Text = DataGridViewClientes.SelectedRows(0).Cells("nome").Value
            ws_codcli = DataGridViewClientes.SelectedRows(0).Cells("código").Value
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Starts the same program as F4, but without requiring a selected row.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        If File.Exists(CaixaModulo.App_Path() + "\retira.ex") Then
            Shell(CaixaModulo.App_Path() + "\retira.ex")
        End If
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Reloads from the database and resets the sort to Nome.
        ExibirClientes()
    End Sub

    Private Sub Button1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.DoubleClick

    End Sub


    ''' <summary>
    ''' With no row selected it opens the client form. Otherwise it sets codcli from the first
    ''' selected row with a nonzero code and then opens Extrato modally.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        If DataGridViewClientes.SelectedRows.Count = 0 Then
            FrmClientes.ShowDialog()
            Exit Sub
        End If

        For Each linha In DataGridViewClientes.Rows


            If linha.selected = True Then


                If Not DataGridViewClientes.SelectedRows(0).Cells(0).Value = 0 Then
                    codcli = DataGridViewClientes.SelectedRows(0).Cells(0).Value
                    Extrato.ShowDialog()
                    Exit For
                End If

            End If

        Next


    End Sub

End Class
End Namespace
