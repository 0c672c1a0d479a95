Imports System.Data.OleDb
Namespace Pdv
''' <summary>
''' Start-up checks of the Caixa screen.
''' </summary>
Public Class Utils

    ''' <summary>
    ''' True when another copy of this program is already running on the machine. Under Mono other
    ''' processes carry the runtime's name, so the copy started from this folder is the one whose
    ''' id the Caixa.pid here holds, while /proc shows it running this program.
    ''' </summary>
    Public ReadOnly Property Verifica_Se_Ja_Existe_Processo_em_Execucao As Boolean
        Get
            Dim Atual As Process = Process.GetCurrentProcess()
            Dim Pid As String = App_Path() & "Caixa.pid", Anterior As Integer
            Dim NaPasta As Boolean = IO.File.Exists(Pid) AndAlso Integer.TryParse(IO.File.ReadAllText(Pid), Anterior) AndAlso Anterior <> Atual.Id _
                AndAlso IO.File.Exists("/proc/" & Anterior & "/cmdline") AndAlso IO.File.ReadAllText("/proc/" & Anterior & "/cmdline").Contains(Atual.ProcessName & ".exe")
            If NaPasta OrElse Process.GetProcessesByName(Atual.ProcessName).Any(Function(Outro) Outro.Id <> Atual.Id) Then
                MsgBox("O Caixa já está em execução nesta máquina.", MsgBoxStyle.Exclamation, "Atenção!")
                Return True
            End If
            IO.File.WriteAllText(Pid, CStr(Atual.Id))
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Loads the till settings that cGravaDados writes to estoque.ini into mVariaveisConfig and
    ''' ModuloSAT, and opens the SAT module chosen there.
    ''' </summary>
    Public Sub Carrega_Dados_do_EstoqueIni()
        ImpressaoManualCFe = Trim(Fu_le_Meuini("Caixa", "ImpressaoManualCFe", 3))
        ImpressaoAutoSAT = Trim(Fu_le_Meuini("SAT", "ImpAutomaticaSAT", 3))
        PerguntarImprimirCFe = Trim(Fu_le_Meuini("Caixa", "PerguntarImprimir", 3))
        ImprimeCodBarras = Trim(Fu_le_Meuini("Cupom", "ImprimeBarras", 3))
        SelecionarImpressora = Trim(Fu_le_Meuini("Caixa", "SelecionarImpressora", 3))
        VisualizaPedido = Trim(Fu_le_Meuini("Caixa", "VisualizarPedido", 3))
        ImpressaoNaoFiscalDireta = Trim(Fu_le_Meuini("Caixa", "Imprime", 3))
        ImpressoraFiscalUtl = Trim(Fu_le_Meuini("Sistema", "ImpressoraFiscal", 50))
        Cab1 = Fu_le_Meuini("Pedido", "CabPed1", 50)
        Cab2 = Fu_le_Meuini("Pedido", "CabPed2", 50)
        Cab3 = Fu_le_Meuini("Pedido", "CabPed3", 50)
        Cab4 = Fu_le_Meuini("Pedido", "CabPed4", 50)
        Cab5 = Fu_le_Meuini("Pedido", "CabPed5", 50)
        BaixaEstoqueCaixa = Trim(Fu_le_Meuini("Caixa", "BaixarEstoque", 3))
        TotalLinhasGrid = Trim(Fu_le_Meuini("Caixa", "LimiteLinhasGrid", 5))
        TempoAtualizaPedidos = Trim(Fu_le_Meuini("Caixa", "TempoAtualizaPedAuto", 15))
        MostraBaixados = Trim(Fu_le_Meuini("Caixa", "MostrarMaximoBaixados", 10))

        SATEcfAtivo = Trim(Fu_le_Meuini("SAT", "Ativo", 3))
        VisualizaCupomSAT = Trim(Fu_le_Meuini("SAT", "VisualizaCupomSAT", 3))
        ModuloSATutl = Trim(Fu_le_Meuini("SAT", "ModuloSAT", 20))
        SenhaSAT = Trim(Fu_le_Meuini("SAT", "SenhaSAT", 20))
        modoSAT = Trim(Fu_le_Meuini("SAT", "ModoSAT", 20))
        CaminhoLogoMarca = Trim(Fu_le_Meuini("SAT", "LogoMarca", 200))
        DefaultPrintReport_SAT = Trim(Fu_le_Meuini("SAT", "ImpPadraoSAT", 50))

        Select Case ModuloSATutl
            Case "Bematech" : FuncaoSAT = New classFuncoesSAT_BemaSAT
            Case "Dimep" : FuncaoSAT = New classFuncoesSAT_DSAT
            Case "Sweda" : FuncaoSAT = New classFuncoesSAT_Sweda
        End Select
    End Sub

    ''' <summary>
    ''' Adds to PedidosSAT in SAT.mdb the columns that later versions read and older databases lack.
    ''' </summary>
    Public Sub VerificaCamposNoBancoSAT()
        Dim Novos As New Dictionary(Of String, String) From {
            {"Hora", "DateTime"}, {"nCFe", "Double"}, {"Valor", "Currency"}, {"CPF", "Text(14)"}}
        ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
        Try
            ConexaoSAT.Open()
            Dim Colunas As DataTable = ConexaoSAT.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "PedidosSAT", Nothing})
            Dim Existentes As New List(Of String)
            For Each Linha As DataRow In Colunas.Rows
                Existentes.Add(Linha("COLUMN_NAME").ToString().ToUpper)
            Next
            For Each Campo In Novos
                If Not Existentes.Contains(Campo.Key.ToUpper) Then
                    cmd = New OleDbCommand("ALTER TABLE PedidosSAT ADD " & Campo.Key & " " & Campo.Value, ConexaoSAT)
                    cmd.ExecuteNonQuery()
                End If
            Next
        Catch ex As Exception
            log(Now & " Verificando campos do banco SAT: " & ex.Message, App_Path() & "LOGPDV.dat")
        Finally
            If ConexaoSAT.State = ConnectionState.Open Then ConexaoSAT.Close()
        End Try
    End Sub
End Class
End Namespace
