' Searches the product table and lets the user pick a product for the sale screen or for editing.
' Load fills the line, sector and brand lists. btProcurar_Click builds a WHERE clause in the
' shared WS_Opção from those lists, the search text and the check boxes, using VerificarCombos to
' turn each chosen description into its code, and then binds the query result to the grid.
' Clicking a row previews its image; double-click or Enter hands the row's code to FrmPrincipal
' and hides the form. Function keys reach the same buttons, and some actions depend on settings
' read through Fu_le_Meuini.
Imports System.Data.OleDb
Imports System.Drawing
Imports System.IO

Namespace Pdv
Public Class procuraprodutos

    ''' <summary>
    ''' Keyboard shortcuts for the whole form: F2 edits, F3 opens the reports, F5 clears, F6
    ''' searches, Escape hides the form and F10 opens the stock query. F2, F5 and F6 go through
    ''' PerformClick so they follow the same checks as the buttons.
    ''' </summary>
    Private Sub procuraprodutos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F2 Then
            Button1.PerformClick()
        End If

        If e.KeyCode = Keys.F3 Then
            FrmRelatórios.Show()
        End If

        If e.KeyCode = Keys.F5 Then
            btLimpar.PerformClick()
            txtProcurarPor.Focus()
        End If
        
        If e.KeyCode = Keys.F6 Then
            btProcurar.PerformClick()
        End If

        If e.KeyCode = Keys.Escape Then
            Me.Hide()
        End If
        If e.KeyCode = Keys.F10 Then
            ' F10 opens the stock query only when the ConsultarEstoque setting is "S", case and
            ' surrounding spaces ignored; any other value makes the key do nothing.
            If Fu_le_Meuini("PDV", "ConsultarEstoque", 3).Trim.ToUpper = "S" Then    'verificar permissão para alterar.
                FrmConsultaEstoque.ShowDialog()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Load runs once per form instance. Escape only hides the form, so the three lists are not
    ''' filled again when it is shown later.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EncheCombo(txtLinha, "select * from linha", "Linha_descricao")
        EncheCombo(txtSetor, "select * from setor", "setor_descricao")
        EncheCombo(txtmarca, "select * from marca", "marca")
        ' Button2 is the button form of the F10 stock query, so it is shown under the same
        ' setting.
        If Fu_le_Meuini("PDV", "ConsultarEstoque", 3).Trim.ToUpper = "S" Then    'verificar permissão para alterar.
            Button2.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Builds the filter, runs the search and lays out the grid. Each selected list adds an
    ''' equality on its code, and each ticked box adds a condition. All of them are joined with
    ''' "and", so together they narrow the result.
    ''' </summary>
    Private Sub btProcurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btProcurar.Click
        Dim Parametros As New List(Of String)

        If Fu_le_Meuini("PDV", "ListarInativos", 3).Trim.ToUpper = "S" Then
        End If
        ' The clause starts with one condition so that every later filter can simply append " and
        ' ...".
        WS_Opção = " where estoque_codigo > '0' "
        If txtLinha.Text <> "" Then
            ' VerificarCombos returns its code through the shared ws_CodigoCombo, so the value is
            ' copied right after the call, before the next lookup overwrites it.
            VerificarCombos("linha", txtLinha.Text, "linha_descricao", "linha_codigo")
            ws_codlinha = ws_CodigoCombo
            WS_Opção = WS_Opção & " and  estoque_linha=" & ws_codlinha & " "
        End If
        If txtSetor.Text <> "" Then
            VerificarCombos("setor", txtSetor.Text, "setor_descricao", "setor_codigo")
            ws_codsetor = ws_CodigoCombo
            WS_Opção = WS_Opção & " and estoque_setor=" & ws_codsetor & " "
        End If
        If txtmarca.Text <> "" Then
            VerificarCombos("marca", txtmarca.Text, "marca", "código")
            ws_codmarca = ws_CodigoCombo
            WS_Opção = WS_Opção & " and estoque_marca=" & ws_codmarca & " "
        End If
        If Trim(txtProcurarPor.Text) <> "" Then
            ' A blank search text adds no description filter at all, rather than matching "%%".
            ' The notes and the bar code/reference, when checked, are searched as alternatives to
            ' the description, inside the parentheses, so the filters above still hold.
            WS_Opção = WS_Opção & " and (estoque_descrição  like ? "
            ' OleDb binds "?" placeholders by position, so each Parametros.Add must come in the
            ' same order as its "?" in the text. For example, the search text "cafe" with both
            ' boxes ticked gives four "?" and four values, each "%cafe%".
            Parametros.Add("%" & Trim(txtProcurarPor.Text) & "%")
            If CheckProcurarOBS.Checked = True Then
                WS_Opção = WS_Opção & "  or  estoque_memo like ? "
                Parametros.Add("%" & Trim(txtProcurarPor.Text) & "%")
            End If
            If CheckProcurarREFCodBarras.Checked = True Then
                WS_Opção = WS_Opção & "  or estoque_codbarras like ? or estoque_referência like ?"
                Parametros.Add("%" & Trim(txtProcurarPor.Text) & "%")
                Parametros.Add("%" & Trim(txtProcurarPor.Text) & "%")
            End If
            WS_Opção = WS_Opção & ") "
        End If
        ' estoque_ativo = -1 keeps only active products; -1 is how Access stores True. The setting
        ' "N" forces this filter, and the Inativos box adds the same condition again.
        If Fu_le_Meuini("PDV", "ListarInativos", 3).Trim.ToUpper = "N" Then        'listar inativos
            WS_Opção = WS_Opção & "  and estoque_ativo = -1 "
        End If
        If Inativos.Checked = True Then
            WS_Opção = WS_Opção & "  and estoque_ativo = -1 "
        End If
        ' The stock filters test the stock the Estoque column shows, estoque_anterior+entradas-saídas.
        If CheckNaoListarZero.Checked Then
            WS_Opção = WS_Opção & "  and estoque_anterior+entradas-saídas > 0 "
        End If
        If CheckListarZero.Checked Then
            WS_Opção = WS_Opção & "  and estoque_anterior+entradas-saídas <= 0 "
        End If
        If CheckEstMin.Checked Then
            ' Lists products at or below their minimum. For example, minimum 5 with 3+4-2 = 5 in
            ' stock is listed, and with 6 in stock it is not.
            WS_Opção = WS_Opção & "  and estoque_minimo >= estoque_anterior+entradas-saídas "
        End If

        Conexao = New OleDbConnection(ConnectionString)
        ' The aliases fix the column order Código, Referência, Descrição, Preço, Estoque, Obs,
        ' figura; the widths set by index below depend on this order. The format calls return
        ' text, so a price of 5 shows as "5.00".
        MySql = "select estoque_codigo as [Código], estoque_Referência as [Referência],estoque_descrição as [Descrição],format(estoque_tabela,'##0.00') as [Preço] ,"
        MySql = MySql & " format(estoque_anterior+entradas-saídas,'##0') as [Estoque],estoque_memo as[Obs],estoque_figura as figura from produtos " & WS_Opção & " order by estoque_descrição "
        da = New OleDb.OleDbDataAdapter(MySql, Conexao)
        ' The names @p0, @p1… only keep the parameters distinct, because OleDb matches them by
        ' position.
        For Each Valor As String In Parametros
            da.SelectCommand.Parameters.AddWithValue("@p" & da.SelectCommand.Parameters.Count, Valor)
        Next
        ds = New DataSet
        ' Fill opens the closed connection itself and closes it again after reading.
        da.Fill(ds, "produtos")
        DataGridViewProcuraProduto.DataSource = ds.Tables("produtos")

        With DataGridViewProcuraProduto.RowTemplate
            .Height = 30
            .MinimumHeight = 30
        End With

        DataGridViewProcuraProduto.GridColor = Color.Red
        DataGridViewProcuraProduto.CellBorderStyle = DataGridViewCellBorderStyle.None
        DataGridViewProcuraProduto.BackgroundColor = Color.LightGray
        DataGridViewProcuraProduto.DefaultCellStyle.SelectionBackColor = Color.Green
        DataGridViewProcuraProduto.DefaultCellStyle.SelectionForeColor = Color.Yellow
        DataGridViewProcuraProduto.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        DataGridViewProcuraProduto.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        DataGridViewProcuraProduto.AllowUserToResizeColumns = False
        DataGridViewProcuraProduto.RowsDefaultCellStyle.BackColor = Color.Bisque
        DataGridViewProcuraProduto.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        ' Indexes 0 to 5 are the first six aliases of the select, in that order.
        DataGridViewProcuraProduto.Columns(0).Width = 50
        DataGridViewProcuraProduto.Columns(1).Width = 100
        DataGridViewProcuraProduto.Columns(2).Width = 350
        DataGridViewProcuraProduto.Columns(3).Width = 70
        DataGridViewProcuraProduto.Columns(4).Width = 60
        DataGridViewProcuraProduto.Columns(5).Width = 600
        ' figura stays in the result because CellClick reads the image file name from it; it is
        ' only kept out of view.
        DataGridViewProcuraProduto.Columns("figura").Visible = False

        DataGridViewProcuraProduto.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridViewProcuraProduto.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGridViewProcuraProduto.Focus()
        ' Clears the shared clause so that code reading WS_Opção later does not get this search's
        ' filter.
        WS_Opção = ""
    End Sub

    Private Sub txtProcurarPor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProcurarPor.KeyDown
        ' Enter in the search box runs the search, so the user need not reach the button.
        If e.KeyCode = Keys.Enter Then
            btProcurar.PerformClick()
        End If
    End Sub
    Private Sub txtProcurarPor_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProcurarPor.KeyPress
    End Sub
    Private Sub txtProcurarPor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProcurarPor.TextChanged
    End Sub
    ''' <summary>
    ''' Clears the grid and the text filters. The check boxes and the picture keep their state.
    ''' </summary>
    Private Sub btLimpar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLimpar.Click
        DataGridViewProcuraProduto.DataSource = Nothing
        txtLinha.Text = ""
        txtSetor.Text = ""
        txtmarca.Text = ""
        txtProcurarPor.Text = ""
        txtProcurarPor.Focus()

    End Sub
    ''' <summary>
    ''' Fills a combo with one column from any query. It first adds an empty item, which
    ''' btProcurar_Click reads as "no filter". A read error shows a message and leaves the combo
    ''' holding only the rows read so far.
    ''' </summary>
    Private Sub EncheCombo(ByVal NomeCombo As ComboBox, ByVal Sql As String, ByVal NomeCampo As String)
        '---instrução usada para iniciar o combo com um valor 
        NomeCombo.Items.Add("")
        Conexao = New OleDbConnection(ConnectionString)
        MySql = Sql
        cmd = New OleDb.OleDbCommand(MySql, Conexao)
        Try
            cmd.Connection.Open()
            ' CloseConnection makes closing the reader close the connection as well; the Finally
            ' block closes it anyway if it is still open.
            mydrcombo = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If mydrcombo.Read Then
                NomeCombo.Items.Add(mydrcombo(NomeCampo))
                Do While mydrcombo.Read
                    NomeCombo.Items.Add(mydrcombo(NomeCampo))
                Loop
            End If
        Catch ex As Exception
            MsgBox("Erro Durante Leitura da Tabela " & NomeCampo & ".", vbCritical)
        Finally
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Finds the row of table Nome whose column campo equals Chave, and puts that row's
    ''' CódigoRetorno column into ws_CodigoCombo. Only the key value is a parameter, so the table
    ''' and column names must be valid names given by the caller.
    ''' </summary>
    Sub VerificarCombos(ByVal Nome As String, ByVal Chave As String, ByVal campo As String, ByVal CódigoRetorno As String)
        '----rotina de verificação do combo se existir irá retornar o cod exato , se não exisitir 
        '----irá retonar o maior codigo +1
        Conexao = New OleDbConnection(ConnectionString)
        MySql = " select * from " & Nome & " where " & campo & "=?;"
        cmd = New OleDb.OleDbCommand(MySql, Conexao)
        cmd.Parameters.AddWithValue("@chave", Chave)
        Try
            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.Read Then
                ws_CodigoCombo = MyDR(CódigoRetorno)
            Else
                Conexao.Close()
                Conexao = New OleDbConnection(ConnectionString)
                WS_Opção = "Incluir"
                MySql = " select max(codigoCliente) as [CodigoMax] from clientes "
                cmd = New OleDb.OleDbCommand(MySql, Conexao)
                cmd.Connection.Open()
                MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                If MyDR.Read Then
                    ws_CodigoCombo = MyDR("CodigoMax") + 1
                End If
            End If
            Conexao.Close()
        Catch ex As Exception
            ' On error a message is shown, and ws_CodigoCombo keeps whatever value it already had.
            MsgBox("Erro Durante Leitura da Tabela: " & Nome, vbCritical)
        Finally
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try
    End Sub

    Private Sub DataGridViewProcuraProduto_CausesValidationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridViewProcuraProduto.CausesValidationChanged
    End Sub
    Private Sub DataGridViewProcuraProduto_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewProcuraProduto.CellClick
        ' SelectedRows(0) is the clicked row because the grid uses full-row selection; a header click
        ' on an empty result has none. The preview changes only when the file exists under
        ' App_Path\imagens; otherwise the previous image stays.
        If DataGridViewProcuraProduto.SelectedRows.Count > 0 AndAlso Not IsDBNull(DataGridViewProcuraProduto.SelectedRows(0).Cells("figura").Value) Then
            If Trim(DataGridViewProcuraProduto.SelectedRows(0).Cells("figura").Value.ToString) <> "" Then
                If File.Exists(App_Path() & "\imagens\" & DataGridViewProcuraProduto.SelectedRows(0).Cells("figura").Value.ToString) Then
                    ' The file stays open until the image is disposed (read as a stream, which also takes the Windows path under Mono).
                    PictureBox1.Image = Image.FromStream(File.OpenRead(App_Path() & "\imagens\" & DataGridViewProcuraProduto.SelectedRows(0).Cells("figura").Value))
                End If
            End If
        End If
    End Sub
    Private Sub DataGridViewProcuraProduto_CellContentDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewProcuraProduto.CellContentDoubleClick
    End Sub
    ''' <summary>
    ''' Moving focus to the search button lets Enter, pressed right after choosing from a list,
    ''' click it.
    ''' </summary>
    Private Sub txtLinha_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLinha.SelectedIndexChanged
        btProcurar.Focus()
    End Sub
    Private Sub txtSetor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSetor.SelectedIndexChanged
        btProcurar.Focus()
    End Sub
    Private Sub txtmarca_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtmarca.SelectedIndexChanged
        btProcurar.Focus()
    End Sub
    Private Sub DataGridViewProcuraProduto_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewProcuraProduto.CellContentClick

    End Sub

    ''' <summary>
    ''' Sends the double-clicked product to the sale screen. The code is written into FrmPrincipal's
    ''' product box, which gets focus before SendKeys, so the queued Enter is handled there as if
    ''' typed. Then this form hides.
    ''' </summary>
    Private Sub DataGridViewProcuraProduto_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewProcuraProduto.CellDoubleClick
        If DataGridViewProcuraProduto.SelectedRows.Count > 0 AndAlso Not IsDBNull(DataGridViewProcuraProduto.SelectedRows(0).Cells(0).Value) Then
            FrmPrincipal.TxtCódigoProduto.Text = DataGridViewProcuraProduto.SelectedRows(0).Cells(0).Value
            FrmPrincipal.TxtCódigoProduto.Focus()
            SendKeys.Send("{ENTER}")
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Enter in the grid does what the double-click does, using the first selected row's code and
    ''' skipping an empty code.
    ''' </summary>
    Private Sub DataGridViewProcuraProduto_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridViewProcuraProduto.KeyDown
        If e.KeyCode = Keys.Enter Then
            For Each Row In DataGridViewProcuraProduto.Rows
                If Row.selected = True Then
                    If DataGridViewProcuraProduto.SelectedRows(0).Cells(0).Value <> "" Then
                        FrmPrincipal.TxtCódigoProduto.Text = DataGridViewProcuraProduto.SelectedRows(0).Cells(0).Value
                        FrmPrincipal.TxtCódigoProduto.Focus()
                        SendKeys.Send("{ENTER}")
                        Me.Hide()
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Opens the product form, for the selected product when there is one. When ProdutosBloqueio is
    ''' "S", the administrator password form must first leave ValidaSenha True, or nothing opens.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Fu_le_Meuini("PDV", "ProdutosBloqueio", 3).Trim.ToUpper = "S" Then    'verificar permissão para alterar.
            'trecho para bloquear usuarios alterar produtos
            Call FrmSenhaADM.ShowDialog()
            If ValidaSenha = False Then
                MsgBox("Operação não permitida.", MsgBoxStyle.Information)
                Exit Sub
            End If
        End If


        ' With an empty grid, or no row whose code is filled, Produtos opens with no product
        ' loaded.
        If DataGridViewProcuraProduto.Rows.Count = 0 Then
            Produtos.Show()
        Else
            For Each Row In DataGridViewProcuraProduto.Rows
                If Row.selected = True Then
                    If DataGridViewProcuraProduto.SelectedRows(0).Cells(0).Value <> "" Then
                        ' The code goes into Produtos' code box, and the queued Enter is meant to
                        ' load that product once the form is shown.
                        Produtos.TxtCódigo.Text = DataGridViewProcuraProduto.SelectedRows(0).Cells(0).Value
                        SendKeys.Send("{ENTER}")
                        Produtos.Show()
                        Exit Sub
                    End If
                End If
            Next
            Produtos.Show()
        End If
    End Sub

    ''' <summary>
    ''' The two stock boxes mirror each other: ticking one unticks the other, and unticking one
    ''' ticks the other. Setting the partner raises its own handler, but that handler only sets this
    ''' box to the value it already has, so no further events follow.
    ''' </summary>
    Private Sub CheckNaoListarZero_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckNaoListarZero.CheckedChanged
        If CheckNaoListarZero.Checked = True Then
            CheckListarZero.Checked = False
        Else
            CheckListarZero.Checked = True
        End If
    End Sub

    Private Sub CheckListarZero_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckListarZero.CheckedChanged
        If CheckListarZero.Checked = True Then
            CheckNaoListarZero.Checked = False
        Else
            CheckNaoListarZero.Checked = True
        End If
    End Sub

    Private Sub txtProcurarPor_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtProcurarPor.MouseDown
    End Sub

    ''' <summary>
    ''' Unlike F10, the button asks for a selected product before it opens the stock query.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        If DataGridViewProcuraProduto.SelectedRows.Count = 0 Then
            MsgBox("Selecionar produto para pesquisa.", MsgBoxStyle.Information)
        Else
            FrmConsultaEstoque.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' F3 opens the same reports form with Show, which does not block; this button opens it as a
    ''' modal dialog.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        FrmRelatórios.ShowDialog()
    End Sub
End Class
End Namespace
