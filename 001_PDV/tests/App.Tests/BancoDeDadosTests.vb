Imports Pdv
Imports System.Windows.Forms

' The program's databases as the Caixa program's start opens them (AbreBancodeDados): Empresa.mdb
' beside the program and the main database its row names, made from the scripts in Banco\.
Friend Module Programa
    Private aberto As Boolean
    Friend Sub AbrirBancos()
        SyncLock GetType(Programa)
            If aberto Then Return
            ' App_Path() is the AppDomain's base folder, which ends in a separator when the program
            ' runs; xunit's test domain leaves it out. Mono runs PdvModulo's initialiser, which reads
            ' it, as soon as it compiles a method that uses the module, so it runs again here.
            Dim setup = CType(GetType(AppDomain).GetProperty("SetupInformationNoCopy", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(AppDomain.CurrentDomain), AppDomainSetup)
            If Not setup.ApplicationBase.EndsWith("/") Then
                setup.ApplicationBase &= "/"
                GetType(PdvModulo).TypeInitializer.Invoke(Nothing, Nothing)
            End If
            Using New Avisos
                Call New Caixa().AbreBancodeDados("1")
            End Using
            aberto = True
        End SyncLock
    End Sub

    ' Runs one statement the way the program does, through its System.Data.OleDb, with positional ? values.
    Friend Function Executar(conexão As String, sql As String, ParamArray valores() As Object) As Object
        Dim OleDb = Function(tipo As String, args As Object()) Activator.CreateInstance(GetType(Caixa).Assembly.GetType("System.Data.OleDb." & tipo), args)
        Dim cmd As Object = OleDb("OleDbCommand", {sql, OleDb("OleDbConnection", {conexão})})
        For Each v In valores
            cmd.Parameters.AddWithValue("?", v)
        Next
        cmd.Connection.Open()
        Dim resultado = cmd.ExecuteScalar()
        cmd.Connection.Close()
        Return resultado
    End Function

    ' A form's default instance (My.Forms), the one the program opens and its classes read.
    Friend Function Padrão(nome As String) As Form
        Dim forms = GetType(Caixa).Assembly.GetType("My.MyProject").GetProperty("Forms", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        Return CType(forms.GetType.GetProperty(nome).GetValue(forms), Form)
    End Function

    ' A key pressed on a control: its KeyDown handlers run.
    Friend Sub Tecla(controle As Control, tecla As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(controle, {New KeyEventArgs(tecla)})
    End Sub

    ' A click on a control of a form that is not shown (PerformClick needs it visible): its Click handlers run.
    Friend Sub Clique(controle As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(controle, {EventArgs.Empty})
    End Sub
End Module

<SobAvisos>
Public Class BancoDeDadosTests
    Shared Sub New()
        AbrirBancos()
    End Sub

    ' The sale screen writes the order's header; DAO.Pedidos reads the order back by its number (?).
    <Fact>
    Public Sub PedidoGravadoÉLidoPeloNúmero()
        Dim número = CStr(New Random().Next(100000, 999999))
        Call New FrmPrincipal().GravarHeaderDoPedido(número)
        Dim pedido = New DAO.Pedidos().ConsultarPedido(número)
        Assert.Single(pedido)
        Assert.Equal("00000", pedido(0).produto)
        Assert.Equal(Today, pedido(0).data)
    End Sub

    ' A payment enters caixa with its date as text (as cGerenciamento_de_Pagamento writes it);
    ' the day's cash book (data = ?) finds it, and no row of another day.
    <Fact>
    Public Sub CaixaDoDiaPelaData()
        Dim documento = CStr(New Random().Next(100000, 999999))
        Dim sql = "INSERT INTO Caixa(lançamento, Data, DC, Banco, Agência, Vencto, Recebimento, Movto, Documento, Pedidos, Valor, Obs) values (?, ?, 'C', '0', '0', ?, ?, '0', ?, ?, ?, ?)"
        Executar(ConnectionString, sql, 1, CStr(Today), CStr(Today), "DINHEIRO", documento, documento, CStr(12.5D), "")
        Executar(ConnectionString, sql, 2, CStr(Today.AddDays(-1)), CStr(Today), "DINHEIRO", documento, documento, CStr(3D), "")
        Dim caixa As List(Of Model.Caixa) = New DAO.Caixa().ConsultarCaixaPorData(CStr(Today))
        Dim linhas = caixa.Where(Function(c) c.documento = documento).ToList()
        Assert.Single(linhas)
        Assert.Equal(12.5D, linhas(0).valor)
    End Sub

    ' Titles issued on a day are found through the Jet date literal #yyyy/mm/dd#.
    <Fact>
    Public Sub TítuloPelaEmissãoComDataJet()
        Dim título = "T" & New Random().Next(100000, 999999)
        Executar(ConnectionString, "insert into Recebimento (numerotitulo, idcliente, tipo, emissao, valor, vencimento, obs, numorigem) values (?, 0, 1, ?, ?, ?, '', '')",
               título, Today.AddDays(-3), 40D, Today.AddDays(27))
        Dim títulos = New DAO.Recebimento().ConsultarTituloPorEmissão(Today.AddDays(-3).ToString("dd/MM/yyyy"))
        Assert.Contains(título, CType(títulos, IEnumerable(Of Model.Recebimento)).Select(Function(t) t.NumeroTitulo))
        Assert.Null(New DAO.Recebimento().ConsultarTituloPorEmissão(Today.AddDays(3650).ToString("dd/MM/yyyy")))
    End Sub

    ' estoque.ini beside the program: what EscreveIni writes, Fu_le_Meuini reads back.
    <Fact>
    Public Sub IniEscritoÉLido()
        EscreveIni("Testes", "Mensagem", "Promoção de Natal")
        Assert.Equal("Promoção de Natal", Fu_le_Meuini("testes", "MENSAGEM", 50))
        Assert.Equal("", Fu_le_Meuini("Testes", "Falta", 50))
    End Sub
End Class
