Imports System.Drawing.Printing.PrintDocument
Imports System.Data.OleDb
Imports System.Data.Sql
Imports Microsoft.Win32
Imports System.Math
Namespace Pdv
Public Class Caixa
    Dim Utilidades As Utils = New Utils
    ''' <summary>
    ''' Counter advanced by 1000 on each Timer1 tick and reset to 0 once it reaches
    ''' TempoDeAtualizacaoDePedidos; see Timer1_Tick.
    ''' </summary>
    Dim Contagem_Timer As Integer = 0

    ''' <summary>
    ''' Startup order matters. AbreBancodeDados builds the connection strings that Permissões needs
    ''' to query the Permissao table. Permissões ends the program, before any grid loads, when the
    ''' user lacks the consult right.
    ''' </summary>
    Sub Caixa_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The window title shows the last write time of the executable file. It is taken from
        ' caixa.ex when that file exists, and from caixa.exe otherwise.
        If Not System.IO.File.Exists(App_Path() & "caixa.ex") Then
            Me.Text = "Caixa" & " - " & System.IO.File.GetLastWriteTime(App_Path() & "caixa.exe")
        Else
            Me.Text = "Caixa" & " - " & System.IO.File.GetLastWriteTime(App_Path() & "caixa.ex")
        End If
        If Utilidades.Verifica_Se_Ja_Existe_Processo_em_Execucao = True Then Close()
        ' The user code first comes from the saved VB registry setting, or an empty string when
        ' none is stored; command-line arguments below override it.
        CodigoDoUsuario = GetSetting("Garmevio", "Usuário", "CódigoDoUsuário", "")
        Dim args() As String
        args = System.Environment.GetCommandLineArgs()
        ' With arguments present, args(1) is taken as the company code and args(2) as the user
        ' code; args(0) is the program path.
        If Environment.GetCommandLineArgs.Length > 1 Then
            CódigoDaEmpresa = args(1)
            CodigoDoUsuario = args(2)
        End If
        AbreBancodeDados(CodEmpresa)
        ' The receipt's second copy reads the company from FrmPrincipal.Empresas, as in the PDV.
        FrmPrincipal.Empresas = OEmpresa.ConsultarEmpresaPorCódigo(CódigoDaEmpresa)
        Permissões()
        Permissão()
        cmdSegundaVia.Enabled = False
        Utilidades.Carrega_Dados_do_EstoqueIni()
        TempoDeAtualizacaoDePedidos = TempoAtualizaPedidos
        ' The refresh timer runs only when the configured interval converts to a number above
        ' zero. An empty or non-numeric value gives Val 0 and leaves the timer off.
        Timer1.Enabled = Val(TempoDeAtualizacaoDePedidos) > 0
        Utilidades.VerificaCamposNoBancoSAT()

    End Sub

    ''' <summary>
    ''' Reads the first row of the empresa table in Empresa.mdb, beside the executable. From its
    ''' database path it builds every connection string the form uses: the main database, SAT.mdb
    ''' and NFe01.mdb in the same folder, and movto01.mdb and Receber01.mdb when they exist there.
    ''' When either of the last two is missing, the main database is used in its place.
    ''' </summary>
    Sub AbreBancodeDados(ByVal Empresa As String)
        Dim connEmpresa As OleDbConnection
        Dim ConnectionStringEmpresa As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & App_Path() & "Empresa.mdb" & ";User Id=admin;Password=;"
        connEmpresa = New OleDbConnection(ConnectionStringEmpresa)
        MySql = " select código,empresa,bancodedados from empresa"
        cmd = New OleDbCommand(MySql, connEmpresa)
        Try
            cmd.Connection.Open()
            ' CloseConnection ties the connection's lifetime to the reader; the Finally block also
            ' closes it if the read fails.
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.Read() Then
                CodEmpresa = MyDR("código")
                BancoDeDados = MyDR("bancodedados")
                ' Must run before the strings below are built, because it fills PastaSistema from
                ' BancoDeDados.
                VerificarNomeDoBancodeDados()
                ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & BancoDeDados & ";User Id=admin;Password=;"
                ConnectionStringSAT = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "SAT.mdb;User Id=admin;Password=;"
                ConnectionStringNFe = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "NFe01.mdb;User Id=admin;Password=;"
                ' Dir returns an empty string when the file is not found, which makes the main
                ' database the source of movement data.
                If Dir(PastaSistema & "\movto01.mdb") = "" Then
                    ConnectionStringMovto = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & BancoDeDados & ";User Id=admin;Password=;"
                Else
                    ConnectionStringMovto = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "\movto01.mdb;User Id=admin;Password=;"
                End If
                If Dir(PastaSistema & "\Receber01.mdb") = "" Then
                    ConnectionStringReceber = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & BancoDeDados & ";User Id=admin;Password=;"
                Else
                    ConnectionStringReceber = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "\Receber01.mdb;User Id=admin;Password=;"
                End If
            Else
                MsgBox("Erro Durante Leitura do Arquivo Empresa.mdb.", MsgBoxStyle.Information, "Catálogo de Produtos")
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
            MsgBox("Erro Durante Leitura da Tabela Empresa.", MsgBoxStyle.Critical, )
        Finally
            If connEmpresa.State = ConnectionState.Open Then connEmpresa.Close()
        End Try
        ' This check runs even after a failed read. With no usable path the application ends here,
        ' so nothing later runs without a main database.
        If Dir(BancoDeDados) = "" Then
            MsgBox("Atenção! Banco de Dados: " & BancoDeDados & ", Não Encontrado.", 16, )
            End
        End If
    End Sub

    ''' <summary>
    ''' Splits BancoDeDados at its last backslash by walking backwards one character at a time. The
    ''' characters after the backslash become NomeDoBancodeDados, and everything up to and including
    ''' it becomes PastaSistema. For "C:\Dados\Loja.mdb" the scan stops at position 9, giving
    ''' "Loja.mdb" and "C:\Dados\". With no backslash the loop leaves i at 0, so PastaSistema is
    ''' empty and the name is the whole path.
    ''' </summary>
    Private Sub VerificarNomeDoBancodeDados()
        Dim i As Integer
        NomeDoBancodeDados = ""
        PastaSistema = ""
        For i = BancoDeDados.Length To 1 Step -1
            If Mid(BancoDeDados, i, 1) = "\" Then Exit For
            NomeDoBancodeDados = Mid(BancoDeDados, i, 1) & NomeDoBancodeDados
        Next
        PastaSistema = Mid(BancoDeDados, 1, i)
    End Sub

#Region "Permissões"

    ''' <summary>
    ''' Resets the three permission flags, then reads the Permissao row for the current user and
    ''' function id 5; each flag turns on only from its matching column. A missing row or a read
    ''' error leaves all three False, and without the consult right the program ends.
    ''' </summary>
    Sub Permissões()
        PermissãoParaAlterar = False
        PermissãoParaExcluir = False
        PermissãoParaConsultar = False
        MySql = " SELECT * FROM Permissao  WHERE idusuario = ? and idfuncao=5"
        Try
            Conexao = New OleDbConnection(ConnectionString)
            cmd = New OleDbCommand(MySql, Conexao)
            ' Val turns a non-numeric or empty user code into 0, so such a code can only match a
            ' row for user 0.
            cmd.Parameters.AddWithValue("?", Val(CodigoDoUsuario))
            If Conexao.State = 0 Then Conexao.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.Read() Then
                If MyDR("alteracao") Then
                    PermissãoParaAlterar = True
                End If
                If MyDR("Exclusao") Then
                    PermissãoParaExcluir = True
                End If
                If MyDR("Consulta") Then
                    PermissãoParaConsultar = True
                End If
            End If
        Catch ex As Exception
            MsgBox("Erro Durante Leitura de Permissões de Usuário: " & Err.Description)
        End Try
        If PermissãoParaConsultar = False Then
            MsgBox("Usuário Sem Permissão para Consulta.", 16, )
            End
        End If
    End Sub

    ''' <summary>
    ''' A second gate after Permissões: the company list loads only with the consult right, and the
    ''' program ends otherwise.
    ''' </summary>
    Private Sub Permissão()
        If PermissãoParaConsultar = True Then
            CarregarEmpresas()
        Else
            End
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Fills the company combo from every row of empresa. ValueMember and DisplayMember are set
    ''' before DataSource so the binding uses them at once. Binding can raise SelectedIndexChanged,
    ''' which checks the cash opening and loads the day's orders.
    ''' </summary>
    Private Sub CarregarEmpresas()
        ConnectionStringEmpresa = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & App_Path() & "empresa.mdb"
        MySql = "select * from empresa"
        Try
            ConexaoEmpresa = New OleDbConnection(ConnectionStringEmpresa)
            If ConexaoEmpresa.State = 0 Then ConexaoEmpresa.Open()
            Dim da As New OleDbDataAdapter(MySql, ConexaoEmpresa)
            dt = New DataTable
            da.Fill(dt)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        With Me.cbxSelecionaEmpresa
            .ValueMember = "código"
            .DisplayMember = "Fantasia"
            .DataSource = dt
        End With
    End Sub
    ''' <summary>
    ''' Each typed character goes through Sonada; a result of 0 marks the key handled, so the combo
    ''' never receives it.
    ''' </summary>
    Private Sub cbxSelecionaEmpresa_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles cbxSelecionaEmpresa.KeyPress
        Dim KeyAscii As Short = CType(Asc(e.KeyChar), Short)
        KeyAscii = Sonada(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Changing company reruns the cash-opening check and reloads the grid of today's orders.
    ''' </summary>
    Private Sub cbxSelecionaEmpresa_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxSelecionaEmpresa.SelectedIndexChanged
        VerificarAberturaCaixa()
        Atualizar()
    End Sub
    ''' <summary>
    ''' F2 reloads the current view, either pending or settled orders depending on baixaNoPedido.
    ''' F10 acts as a click on the receive button, and F12 runs the schema update in
    ''' CriaNovosCampos. F11 passes through the same guards as the manual receipt: rows present,
    ''' optional confirmation, and the cancelled-receipt check.
    ''' </summary>
    Private Sub Caixa_KeyDown(ByVal sender As Object, _
             ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F2 Then
            If baixaNoPedido = False Then
                Atualizar()
            Else
                Baixados()
            End If
        End If
        If e.KeyCode = Keys.F10 Then
            Me.BtnReceber.PerformClick()
        End If
        If e.KeyCode = Keys.F11 Then
            If DataGridView1.RowCount = 0 Then Exit Sub
            If mVariaveisConfig.PerguntarImprimirCFe = "S" Then
                If MsgBox("Deseja Imprimir Cupom Fiscal?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "PerguntarImprimirCFe") = vbNo Then
                    Exit Sub
                End If
            End If
            If Verifica_Cancelado() Then
                Exit Sub
            End If
        End If
        Select Case e.KeyCode
            Case Keys.F12
                CriaNovosCampos()
        End Select

    End Sub

    ''' <summary>
    ''' Adds missing columns to FormaPagto, an index on pedidos(data) and the nCFe column in
    ''' PedidosSAT, reporting each step in a message box. The column work runs only when FormaPagto
    ''' has at least one row. Each presence check is a case-insensitive substring search in a
    ''' comma-joined list of the table's column names.
    ''' </summary>
    Sub CriaNovosCampos()
        Conexao = New OleDbConnection(ConnectionString)
        Conexao.Open()
        MySql = "Select * from formapagto"
        Try
            cmd = New OleDbCommand(MySql, Conexao)
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.Read Then
                Dim sColumn As String
                Dim sColumns As String = ""
                ' This time, specify "COLUMNS" next to the table name
                Dim columns As DataTable = Conexao.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "FormaPagto", Nothing})
                For i As Integer = 0 To columns.Rows.Count - 1
                    Console.WriteLine(columns.Rows(i)("COLUMN_NAME").ToString())
                    sColumn = columns.Rows(i)("COLUMN_NAME").ToString()
                    sColumns = sColumns & sColumn & ", "
                Next
                ' Closing and reopening releases the connection from the still-open reader before
                ' the ALTER commands run on it.
                Conexao.Close()
                Conexao.Open()
                If InStr(sColumns, "Tipo", CompareMethod.Text) Then
                    MsgBox("Coluna - Tipo - Já Existe No Banco de Dados", MsgBoxStyle.Information, "GARMEVIO")
                Else
                    Sql = "ALTER TABLE Formapagto add Tipo Char(3)"
                    cmd = New OleDbCommand(Sql, Conexao)
                    cmd.ExecuteNonQuery()
                    ' Fills the new column on existing rows with a single space, so those rows do
                    ' not hold null there.
                    Sql = "update formapagto set tipo = ' ' "
                    cmd = New OleDbCommand(Sql, Conexao)
                    cmd.CommandText = Sql
                    cmd.ExecuteNonQuery()
                    MsgBox("Coluna - Tipo. Criado Com Sucesso!", MsgBoxStyle.Information, "GARMEVIO")
                End If
                If InStr(sColumns, "InsereRecebimento", CompareMethod.Text) Then
                    MsgBox("Coluna - InsereRecebimento - Já Existe No Banco de Dados", MsgBoxStyle.Information, "GARMEVIO")
                Else
                    Sql = "ALTER TABLE Formapagto add InsereRecebimento Bit"
                    cmd = New OleDbCommand(Sql, Conexao)
                    cmd.ExecuteNonQuery()
                    MsgBox("Coluna - InsereRecebimento. Criado Com Sucesso!", MsgBoxStyle.Information, "GARMEVIO")
                End If
                If InStr(sColumns, "ReceberPago", CompareMethod.Text) Then
                    MsgBox("Coluna - ReceberPago - Já Existe No Banco de Dados", MsgBoxStyle.Information, "GARMEVIO")
                Else
                    Sql = "ALTER TABLE Formapagto add ReceberPago Bit"
                    cmd = New OleDbCommand(Sql, Conexao)
                    cmd.ExecuteNonQuery()
                    MsgBox("Coluna - ReceberPago. Criado Com Sucesso!", MsgBoxStyle.Information, "GARMEVIO")
                End If
                If InStr(sColumns, "Documento", CompareMethod.Text) Then
                    MsgBox("Coluna - Documento - Já Existe No Banco de Dados", MsgBoxStyle.Information, "GARMEVIO")
                Else
                    Sql = "ALTER TABLE Formapagto add Documento Char(30)"
                    cmd = New OleDbCommand(Sql, Conexao)
                    cmd.ExecuteNonQuery()
                    Sql = "update formapagto set Documento = ' ' "
                    cmd = New OleDbCommand(Sql, Conexao)
                    cmd.CommandText = Sql
                    cmd.ExecuteNonQuery()
                    MsgBox("Coluna - Documento. Criado Com Sucesso! ", MsgBoxStyle.Information, "GARMEVIO")
                End If
                MsgBox("Função Executada Com Sucesso!", MsgBoxStyle.Information, "GARMEVIO")
            End If
        Catch ex As Exception
            MsgBox("Erro Ao Criar Colunas! " & Err.Description, MsgBoxStyle.Critical, "ATENÇÃO!")
        End Try
        ' Reuses cmd, so this runs on the main connection. When the index already exists the
        ' provider raises an error, which is shown in a message box and otherwise ignored.
        Try
            Sql = "CREATE INDEX dataIndex ON pedidos (data)"
            cmd.CommandText = Sql
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' The ALTER runs on every call. Once nCFe exists, the error is shown as a warning and
        ' nothing else changes.
        Try
            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
            If ConexaoSAT.State = 0 Then ConexaoSAT.Open()
            Sql = "ALTER TABLE PedidosSAT add nCFe integer"
            cmd = New OleDbCommand(Sql, ConexaoSAT)
            cmd.ExecuteNonQuery()
            MsgBox("Campo nCFe Criado com sucesso na tabela PedidosSAT", MsgBoxStyle.Information, "")
            If ConexaoSAT.State = ConnectionState.Open Then ConexaoSAT.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Atenção")
        End Try
        Conexao.Close()
    End Sub

    ''' <summary>
    ''' Sets CaixaAberto by looking for today's "Saldo Inicial" row in the Caixa table. When the
    ''' PedirOperador value read by Fu_le_Meuini is "S", the row must also belong to CódigoOperador
    ''' and have movto '0'. SQL Server gets a quoted date from ConverteDataSQL; other databases get
    ''' a Jet #yyyy-MM-dd# literal.
    ''' </summary>
    Sub VerificarAberturaCaixa()
        If Fu_le_Meuini("pdv", "PedirOperador", 3).Trim.ToUpper = "S" Then
            If TipoBcoDados = "SQL" Then
                MySql = "Select convert(VARCHAR, data, 103),Recebimento from Caixa where data = '" & ConverteDataSQL(Today) & "' and Recebimento = 'Saldo Inicial' and operador='" & CódigoOperador & "' and movto='0' "
            Else
                MySql = "Select Data,Recebimento from Caixa where data = #" & Format(Date.Today, "yyyy-MM-dd") & "# and Recebimento = 'Saldo Inicial' and operador='" & CódigoOperador & "'  and movto='0'"
            End If

        Else
            If TipoBcoDados = "SQL" Then
                MySql = "Select convert(VARCHAR, data, 103),Recebimento from Caixa where data = '" & ConverteDataSQL(Today) & "' and Recebimento = 'Saldo Inicial' "
            Else
                MySql = "Select Data,Recebimento from Caixa where data = #" & Format(Date.Today, "yyyy-MM-dd") & "# and Recebimento = 'Saldo Inicial' "
            End If
        End If

        Try
            Conexao = New OleDbConnection(ConnectionString)
            If Conexao.State = 0 Then Conexao.Open()
            cmd = New OleDbCommand(MySql, Conexao)
            MyDrVerificar = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            ' Any matching row means the cash is open; no row shows the warning and sets
            ' CaixaAberto to False. An exception leaves CaixaAberto unchanged.
            If MyDrVerificar.HasRows = True Then
                If MyDrVerificar.Read() = True Then
                    CaixaAberto = True
                Else
                    MsgBox("Caixa não inicializado!", MsgBoxStyle.Information, "GARMEVIO")
                    CaixaAberto = False
                End If
            Else
                MsgBox("Caixa não inicializado!", MsgBoxStyle.Information, "GARMEVIO")
                CaixaAberto = False
            End If
            MyDrVerificar.Close()
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Adds up column 4, the formatted order value, over every selected row and shows the sum; with
    ''' nothing selected the total is 0.
    ''' </summary>
    Public Sub Soma_Pedidos_Selecionados()
        Dim SomaPedido As Decimal
        Dim i As Integer
        For i = 0 To DataGridView1.SelectedRows.Count - 1
            SomaPedido = SomaPedido + DataGridView1.SelectedRows(i).Cells(4).Value
        Next
        Totalizar_Pedidos(SomaPedido)
    End Sub
    ''' <summary>
    ''' Writes the same formatted total to the label and to the shared
    ''' ValorTotalPedidoTelaRecebimento. Under a comma-decimal culture, 1234.5 becomes "1.234,50"
    ''' and zero becomes "0,00", which is the text metodo_receber treats as nothing selected.
    ''' </summary>
    Private Sub Totalizar_Pedidos(ByVal Tot As Decimal)
        LabelValorTotal.Text = Format(Tot, "###,##0.00")
        ValorTotalPedidoTelaRecebimento = Format(Tot, "###,##0.00")
    End Sub

    ''' <summary>
    ''' Loads today's pending orders (Lançamento 0, Status '0'), newest first, capped at
    ''' LimiteLinhasGrid rows. When that setting is missing, "200" is written to the ini file and
    ''' used. Jet reads #...# literals month first, hence the MM-dd-yyyy format.
    ''' </summary>
    Sub GridInicial()
        Dim retorno As String
        retorno = Fu_le_Meuini("Caixa", "LimiteLinhasGrid", 5)
        If retorno = Nothing Then
            WritePrivateProfileString("Caixa", "LimiteLinhasGrid", "200", ArquivoIni)
            retorno = "200"
        End If
        Sql = "SELECT top " & retorno & " Pedidos.Número, Clientes.RazaoSocial as [Cliente], vendedores.nome as [Vendedor], Pedidos.Data As [Data], "
        Sql = Sql & " Format(Pedidos.Valor, '###,##0.00') as [VrPedido], Pedidos.Flag As [Flag], Pedidos.Status As [Status]"
        Sql = Sql & " From Pedidos,vendedores,clientes "
        Sql = Sql & " where (Pedidos.Data) = #" & Format(Date.Today, "MM-dd-yyyy") & "# and Pedidos.Lançamento = 0 and Pedidos.vendedor = Vendedores.código "
        Sql = Sql & " and Clientes.CodigoCliente = Pedidos.Cliente and Pedidos.Status = '0' order by data desc, número desc "
        Try
            If Conexao.State = 0 Then
                Conexao = New OleDbConnection(ConnectionString)
                Conexao.Open()
            End If
            VerificarDataGridview1(Sql)
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        Catch ex As Exception
            MsgBox("Erro Durante a Leitura da Tabela Pedidos: " + ex.Message.ToString, MsgBoxStyle.Critical, "Garmevio")
        End Try
    End Sub

    Sub Baixados()
        Try
            If mVariaveisConfig.MostraBaixados = "1D" Then
                LimiteDataBaixados = Today.AddDays(-1)
            ElseIf mVariaveisConfig.MostraBaixados = "2D" Then
                LimiteDataBaixados = Today.AddDays(-2)
            ElseIf mVariaveisConfig.MostraBaixados = "3D" Then
                LimiteDataBaixados = Today.AddDays(-3)
            ElseIf mVariaveisConfig.MostraBaixados = "1S" Then
                LimiteDataBaixados = Today.AddDays(-7)
            ElseIf mVariaveisConfig.MostraBaixados = "2S" Then
                LimiteDataBaixados = Today.AddDays(-14)
            ElseIf mVariaveisConfig.MostraBaixados = "1M" Then
                LimiteDataBaixados = Today.AddDays(-30)
            ElseIf mVariaveisConfig.MostraBaixados = "todos" Then
                LimiteDataBaixados = Today.AddDays(-90)
            End If
            Conexao = New OleDbConnection(ConnectionString)
            If Conexao.State = 0 Then Conexao.Open()
            Sql = "SELECT Pedidos.número, clientes.RazaoSocial As [Cliente], vendedores.nome As [Vendedor], Pedidos.data As [Data],"
            Sql = Sql & " Format(Pedidos.Valor, '###,##0.00') As [Valor], Pedidos.flag As [Flag], Pedidos.status As [Status] "
            Sql = Sql & " FROM (vendedores INNER JOIN Pedidos On vendedores.código = Pedidos.vendedor) INNER JOIN clientes On Pedidos.cliente = clientes.CodigoCliente  "
            Sql = Sql + " WHERE (((Pedidos.status)='1') And ((Pedidos.lançamento)=0) And ((Pedidos.data)>=#" & Format(LimiteDataBaixados, "MM-dd-yyyy") & "#))"
            Sql = Sql & " ORDER BY Pedidos.número DESC "
            VerificarDataGridview1(Sql)
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        Catch ex As Exception
            MsgBox("Erro Durante a Leitura da Tabela Pedidos: " + ex.Message.ToString, MsgBoxStyle.Critical, "Garmevio")
        Finally
            Conexao.Close()
        End Try
    End Sub

    Private Sub FormaPagto()
        Conexao = New OleDbConnection(ConnectionString)
        Sql = "SELECT FormaPagto.DescriçãoPagto as [Recebimento],Format(FormaPagto.Valor, '###,##0.00')as [Valor], FormaPagto.Tipo as [Tipo] From FormaPagto"
        cmd = New OleDbCommand(Sql, Conexao)
        Try
            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            MyDR.Read()
        Catch ex As Exception
            MsgBox("Erro Durante a Leitura da Tabela Recebimento: " + ex.Message.ToString, MsgBoxStyle.Critical, "Garmevio")
        Finally
            Conexao.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The all-orders view allows both the second copy and receiving.
    ''' </summary>
    Private Sub BtnTodos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTodos.Click
        TodosGrid()
        cmdSegundaVia.Enabled = True
        Me.BtnReceber.Enabled = True
    End Sub

    ''' <summary>
    ''' Lists orders with Lançamento 0 and any status, from 30 days before today onward. DD passes
    ''' through text and back to Date before being written as a month-first Jet literal.
    ''' </summary>
    Private Sub TodosGrid()
        Dim DD As Date = Today
        DD = Format(DD.AddDays(-30), "")
        Sql = "SELECT Pedidos.Número, Clientes.RazaoSocial As [Cliente], vendedores.nome As [Vendedor], Pedidos.Data As [Data], "
        Sql = Sql & " Format(Pedidos.Valor, '###,##0.00') As [Valor], Pedidos.Flag As [Flag], Pedidos.Status As [Status]"
        Sql = Sql & " FROM Clientes"
        Sql = Sql & " INNER JOIN (vendedores INNER JOIN Pedidos On vendedores.código = Pedidos.vendedor) On Clientes.CodigoCliente = Pedidos.cliente "
        Sql = Sql + " WHERE Lançamento = 0 and data >= #" & Format(DD, "MM-dd-yyyy") & "#"

        Try
            If Conexao.State = 0 Then Conexao.Open()
            VerificarDataGridview1(Sql)
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        Catch ex As Exception
            MsgBox("Erro Durante a Leitura da Tabela Pedidos: " + ex.Message.ToString, MsgBoxStyle.Critical, "Garmevio")
        Finally
            Conexao.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Binds a query result to DataGridView1 and styles it. Column setup works by position, so
    ''' every query passed in must return the same seven columns in this order: number, client,
    ''' seller, date, value, flag, status. The rest of the form also reads cells 0, 1, 4 and 6 by
    ''' these positions.
    ''' </summary>
    Private Sub VerificarDataGridview1(ByVal MySQL As String)
        If Fu_le_Meuini("Caixa", "LimiteLinhasGrid", 5) = Nothing Then
            WritePrivateProfileString("Caixa", "LimiteLinhasGrid", "200", ArquivoIni)
        End If
        DataGridView1.DataSource = Nothing
        Cursor = Cursors.WaitCursor
        da = New OleDbDataAdapter(MySQL, Conexao)
        dt = New DataTable("Pedidos")
        da.Fill(dt)
        ' Sorting the default view keeps the newest date and highest number on top, whatever ORDER
        ' BY the query used.
        dt.DefaultView.Sort = "Data Desc, Número Desc"
        DataGridView1.DataSource = dt
        Me.totrows.Text = dt.Rows.Count
        Cursor = Cursors.Default

        With Me.DataGridView1.RowTemplate
            .Height = 20
            .MinimumHeight = 20
        End With
        Me.DataGridView1.GridColor = Color.Red
        Me.DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.None
        Me.DataGridView1.BackgroundColor = Color.LightGray

        Me.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Green
        Me.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.Yellow
        Me.DataGridView1.DefaultCellStyle.WrapMode = 1
        Me.DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.AllowUserToResizeColumns = False

        Me.DataGridView1.RowsDefaultCellStyle.BackColor = Color.Bisque
        Me.DataGridView1.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        Me.DataGridView1.Columns(0).Width = 60
        Me.DataGridView1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        Me.DataGridView1.Columns(1).Width = 350

        Me.DataGridView1.Columns(2).Width = 70
        Me.DataGridView1.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Me.DataGridView1.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

        Me.DataGridView1.Columns(3).Width = 70
        Me.DataGridView1.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.DataGridView1.Columns(3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.DataGridView1.Columns(4).Width = 70
        Me.DataGridView1.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Me.DataGridView1.Columns(4).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

        Me.DataGridView1.Columns(5).Width = 45
        Me.DataGridView1.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.DataGridView1.Columns(5).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

        Me.DataGridView1.Columns(6).Width = 50
        Me.DataGridView1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' Clearing the selection after each reload leaves no row selected, matching the zero total
        ' that Atualizar shows.
        Me.DataGridView1.ClearSelection()

    End Sub
    ''' <summary>
    ''' A click recomputes the total over all selected rows, but loads items only for the current
    ''' row.
    ''' </summary>
    Public Sub DataGridView1_Click(sender As Object, e As EventArgs) Handles DataGridView1.Click
        If DataGridView1.RowCount > 0 Then
            Soma_Pedidos_Selecionados()
            Preenche_Datagridview2()
        End If
    End Sub

    ''' <summary>
    ''' Loads the items of the current order into dgvProdutos. These are Pedidos rows with the same
    ''' number and a nonzero Lançamento, joined to Produtos by product code. Order headers use
    ''' Lançamento 0 and items use a nonzero value, so the same table holds both kinds.
    ''' </summary>
    Private Sub Preenche_Datagridview2()
        Try
            Sql = "select Pedidos.produto as [Produto], Produtos.Estoque_descrição as [Descrição], Pedidos.qte as [Qte], "
            Sql = Sql & " Format(Pedidos.Valor, '###,##0.00') as [Valor], Format(Pedidos.desconto, '###,##0.00') as [Desconto], "
            Sql = Sql & " SitTributária as [CST] "
            Sql = Sql & " from Pedidos,Produtos "
            ' The order number goes into the SQL as a bare number, so column 0 must hold a numeric
            ' value.
            Sql = Sql & " where Pedidos.número = " & DataGridView1.CurrentRow.Cells(0).Value & " "
            Sql = Sql & " and Pedidos.produto = Produtos.Estoque_codigo and pedidos.lançamento <> 0 "
            If Conexao.State = 0 Then Conexao.Open()
            Me.dgvProdutos.DataSource = Nothing
            Cursor = Cursors.WaitCursor
            da = New OleDbDataAdapter(Sql, Conexao)
            dt = New DataTable
            da.Fill(dt)
            Cursor = Cursors.Default
            Me.dgvProdutos.DataSource = dt
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        Catch ex As Exception
            MsgBox("Erro Durante a Leitura da Tabela Pedidos: " + ex.Message.ToString, MsgBoxStyle.Critical, "Garmevio")
        Finally
            Conexao.Close()
        End Try
        With Me.dgvProdutos.RowTemplate
            .Height = 20
            .MinimumHeight = 20
        End With
        Me.dgvProdutos.GridColor = Color.Red
        Me.dgvProdutos.CellBorderStyle = DataGridViewCellBorderStyle.None
        Me.dgvProdutos.BackgroundColor = Color.LightGray

        Me.dgvProdutos.DefaultCellStyle.SelectionBackColor = Color.Green
        Me.dgvProdutos.DefaultCellStyle.SelectionForeColor = Color.Yellow
        Me.dgvProdutos.DefaultCellStyle.WrapMode = 1
        Me.dgvProdutos.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.dgvProdutos.AllowUserToResizeColumns = False

        Me.dgvProdutos.RowsDefaultCellStyle.BackColor = Color.Bisque
        Me.dgvProdutos.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        Me.dgvProdutos.Columns(0).Width = 50
        Me.dgvProdutos.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.dgvProdutos.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

        Me.dgvProdutos.Columns(1).Width = 400

        Me.dgvProdutos.Columns(2).Width = 50
        Me.dgvProdutos.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Me.dgvProdutos.Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.dgvProdutos.Columns(3).Width = 60
        Me.dgvProdutos.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Me.dgvProdutos.Columns(3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.dgvProdutos.Columns(4).Width = 60
        Me.dgvProdutos.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Me.dgvProdutos.Columns(4).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

        Me.dgvProdutos.Columns(5).Width = 60
        Me.dgvProdutos.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Me.dgvProdutos.Columns(5).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

    End Sub

    ''' <summary>
    ''' The day view disables the second copy and allows receiving.
    ''' </summary>
    Private Sub BtnDoDia_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDoDia.Click
        GridInicial()
        cmdSegundaVia.Enabled = False
        Me.BtnReceber.Enabled = True
    End Sub

    Sub Finalizar()
        Me.Close()
    End Sub


    ''' <summary>
    ''' The settled view, Status '1', allows the second copy but not receiving.
    ''' </summary>
    Private Sub BtnBaixados_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBaixados.Click
        Baixados()
        cmdSegundaVia.Enabled = True
        Me.BtnReceber.Enabled = False
    End Sub

    ''' <summary>
    ''' Same branch as F2: baixaNoPedido chooses between today's pending orders and the settled
    ''' orders.
    ''' </summary>
    Private Sub BtnAtualizar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAtualizar.Click
        If baixaNoPedido = False Then
            Atualizar()
            Me.DataGridView1.Focus()
        Else
            Baixados()
            Me.DataGridView1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Clears the totals and the items grid before reloading, so old values never sit beside a new
    ''' list.
    ''' </summary>
    Sub Atualizar()
        LabelValorTotal.Text = "0,00"
        Labelrecebimento.Text = "0,00"
        Me.dgvProdutos.DataSource = Nothing
        Me.Labelrecebimento.ForeColor = Color.Blue
        GridInicial()
    End Sub
    ''' <summary>
    ''' Receiving several orders at once requires every selected row to show the same client name in
    ''' column 1; the first mismatch stops with a warning.
    ''' </summary>
    Sub BtnReceber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReceber.Click
        Dim M_CODIGOusuario As String
        If DataGridView1.SelectedRows.Count > 1 Then  '' Verificar se os pedidos selecionados são de cliente igual!
            M_CODIGOusuario = CStr(DataGridView1.CurrentRow.Cells(1).Value)
            For Each rows As DataGridViewRow In DataGridView1.SelectedRows
                If M_CODIGOusuario <> rows.Cells(1).Value Then
                    MsgBox("Não é possível agrupar pedidos de clientes diferentes!", 48, "ATENÇÃO!")
                    Exit Sub
                End If
            Next
        End If
        metodo_receber()
    End Sub
    ''' <summary>
    ''' A total of "0,00" means no order is selected. With rows present the user is asked to pick
    ''' one; with an empty grid nothing happens. Otherwise the receive screen opens modally, but
    ''' only if none of the selected orders already has a Caixa entry.
    ''' </summary>
    Public Sub metodo_receber()
        If LabelValorTotal.Text = "0,00" Then
            If DataGridView1.RowCount > 0 Then
                MsgBox("Favor Selecionar Pedido Para Recebimento!", MsgBoxStyle.Information, "Obrigado!")
                Exit Sub
            End If
        Else
            If Not Verfica_Pedido_Caixa() Then TelaRecebimento.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Returns True at the first selected order whose number, as text, appears in caixa.documento,
    ''' after naming that order in a message. If none is found the function ends without Return,
    ''' which yields False, the Boolean default.
    ''' </summary>
    Public Function Verfica_Pedido_Caixa() As Boolean
        Dim i As Integer
        For i = 0 To DataGridView1.SelectedRows.Count - 1 '' Verificar se os pedidos selecionados já foram recebidos!
            Sql = "Select documento from caixa where documento = '" & DataGridView1.SelectedRows(i).Cells(0).Value & "'"
            If Conexao.State = 0 Then Conexao.Open()
            cmd = New OleDbCommand(Sql, Conexao)
            MyDR = cmd.ExecuteReader()
            If MyDR.Read Then
                MsgBox("Pedido " & DataGridView1.SelectedRows(i).Cells(0).Value & " já recebido!", MsgBoxStyle.Critical, "Atenção!")
                Return True
            End If
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        Next
    End Function

    Private Sub cmdSegundaVia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSegundaVia.Click
        Dim Row As Integer
        Row = DataGridView1.RowCount
        If Row = 0 Then Exit Sub
        ' The selected row's order, as frmProcurarPedido's BtnImprimir takes it.
        NúmeroDoPedido = DataGridView1.CurrentRow.Cells(0).Value
        Call New cImpressao_Cupom_Nao_Fiscal().ImprimirSegundaVia()
    End Sub

    Private Sub cmdAbreCaixa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbreCaixa.Click
        ' The cash opening, as at the PDV's start.
        WS_Opção = ""
        FrmAberturaDeCaixa.Text = "Abertura de Caixa"
        FrmAberturaDeCaixa.ShowDialog()
    End Sub

    Private Sub btnSair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSair.Click
        Finalizar()
    End Sub

    Private Sub btnLançamentos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLançamentos.Click
        Lançamentos.ShowDialog()
    End Sub

    Private Sub BtnECF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSATCFe.Click
        frmSATExplore.ShowDialog()
    End Sub

    ''' <summary>
    ''' After the manual receipt attempt, the grid reloads in the same view that F2 uses, so status
    ''' changes show up.
    ''' </summary>
    Private Sub cmdCFe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCFe.Click
        Impressao_Manual_Cupom_Fiscal()
        If baixaNoPedido = False Then
            Atualizar()
            Me.DataGridView1.Focus()
        Else
            Baixados()
            Me.DataGridView1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The guards run in this order. Any selected order with Status "0" stops with a warning. The
    ''' selected orders must share one client, and the grid must have rows. The user may be asked to
    ''' confirm, and when SATEcfAtivo is "S" a cancelled receipt stops it. An EscCNPJ flag that is
    ''' already set is cleared here and aborts only this attempt; otherwise
    ''' Classe_ImpManual.Verifica_Metodo_Impressao_CFe runs.
    ''' </summary>
    Public Sub Impressao_Manual_Cupom_Fiscal()
        For Each rows As DataGridViewRow In DataGridView1.SelectedRows
            If rows.Cells(6).Value = "0" Then
                MsgBox("Pedido " & rows.Cells(0).Value & " não faturado!", 48, " Impressao_Manual_Cupom_Fiscal")
                Exit Sub
            End If
        Next
        If DataGridView1.SelectedRows.Count > 1 Then
            Dim M_CODIGOusuario As String
            M_CODIGOusuario = CStr(DataGridView1.CurrentRow.Cells(1).Value)
            For Each rows As DataGridViewRow In DataGridView1.SelectedRows   '' Verificar se os pedidos selecionados são de cliente igual!
                If M_CODIGOusuario <> rows.Cells(1).Value Then
                    MsgBox("Não é possível agrupar pedidos de clientes diferentes!", 48, "ATENÇÃO!")
                    Exit Sub
                End If
            Next
        End If
        If DataGridView1.RowCount = 0 Then Exit Sub
        If mVariaveisConfig.PerguntarImprimirCFe = "S" Then
            If MsgBox("Deseja Imprimir Cupom Fiscal?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "PerguntarImprimirCFe") = vbNo Then
                Exit Sub
            End If
        End If
        If mVariaveisConfig.SATEcfAtivo = "S" Then
            If Verifica_Cancelado() Then
                Exit Sub
            End If
        End If
        If EscCNPJ = True Then
            EscCNPJ = False
            Exit Sub
        End If
        Classe_ImpManual.Verifica_Metodo_Impressao_CFe()
    End Sub

    ''' <summary>
    ''' For each selected order, looks in pedidossat for a row with flag '2'; the first match shows
    ''' a warning and returns True. With no match for any order the function ends without Return,
    ''' yielding False.
    ''' </summary>
    Public Function Verifica_Cancelado() As Boolean
        Dim Pedido As Decimal
        For Each rows As DataGridViewRow In DataGridView1.SelectedRows 'Verificar se pedido está cancelado!
            Pedido = rows.Cells(0).Value
            Try
                ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
                If ConexaoSAT.State = 0 Then ConexaoSAT.Open()
                Sql = "select flag from pedidossat where pedido = " & Pedido & " and flag = '2'"
                cmd = New OleDbCommand(Sql, ConexaoSAT)
                MyDR = cmd.ExecuteReader
                If MyDR.Read Then
                    If IsDBNull(MyDR("flag")) Then
                        Return False
                    ElseIf MyDR("flag") <> "2" Then
                        Return False
                    ElseIf MyDR("flag") = "2" Then
                        MsgBox("Cupom " & DataGridView1.CurrentRow.Cells(0).Value & " Já Cancelado!", MsgBoxStyle.Critical, "Atenção!")
                        Return True
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                If ConexaoSAT.State = ConnectionState.Open Then ConexaoSAT.Close()
                MyDR.Close()
            End Try
        Next
    End Function

    Private Sub cmdConfigCaixa_Click(sender As Object, e As EventArgs) Handles cmdConfigCaixa.Click
        SenhaConfigCaixa.ShowDialog()
    End Sub

    ''' <summary>
    ''' Process.Start resolves the relative name, and any failure to start shows the not-found
    ''' warning.
    ''' </summary>
    Private Sub cmdRelatorios_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRelatorios.Click
        Try
            Process.Start("Relatorios_Caixa.exe")
        Catch ex As Exception
            MsgBox("Gerenciador de relatórios do Caixa: 'Relatorios_Caixa', não encontrado na pasta local.", 16, "Atenção!")
        End Try
    End Sub
    ''' <summary>
    ''' With TempoDeAtualizacaoDePedidos at 5000, the counter reaches 5000 on the fifth tick,
    ''' reloads the day's orders and restarts from 0. The reload always uses Atualizar, even when
    ''' the grid is showing settled orders.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Contagem_Timer += 1000
        If Contagem_Timer = TempoDeAtualizacaoDePedidos Then
            Atualizar()
            Contagem_Timer = 0
        End If
    End Sub
    ''' <summary>
    ''' Arrow keys move the current row, so the total and the items are recomputed when the key is
    ''' released, as with a click.
    ''' </summary>
    Private Sub DataGridView1_KeyUp(sender As Object, e As KeyEventArgs) Handles DataGridView1.KeyUp
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
            If DataGridView1.RowCount > 0 Then
                Soma_Pedidos_Selecionados()
                Preenche_Datagridview2()
            End If
        End If
    End Sub

End Class
End Namespace
