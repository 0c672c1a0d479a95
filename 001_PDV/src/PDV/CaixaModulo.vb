' Holds the state that the forms and data-access classes share, with a few helpers: connections,
' commands, readers, SQL strings, user and company context, payment-screen values and print layout
' settings. Credenciadora and CaixaOFF assign Conexao, cmd, MySql and MyDR here rather than using
' locals, so each new query replaces the objects left by the previous one. The helpers filter key
' codes for text boxes, read settings from estoque.ini through the Win32 profile API, and append
' messages to a text log.
Imports System.Data.OleDb
Imports System.IO
Imports Pdv.DAO
Imports Pdv.Model

Namespace Pdv
Module CaixaModulo

#Region "Variáveis Globais"

    ''' <summary>
    ''' Every query in Credenciadora and CaixaOFF replaces this with a new connection, so two
    ''' operations that overlap would close or reuse each other's connection.
    ''' </summary>
    Public Conexao As OleDbConnection
    Public ConexaoMovto As OleDbConnection
    Public ConexaoReceb As OleDbConnection
    Public conexaoNfe As OleDbConnection
    Public conexaoCantina As OleDbConnection
    ''' <summary>
    ''' Shared with MySql and MyDR by the query code, which rebuilds all three on each call.
    ''' </summary>
    Public cmd As OleDbCommand
    Public Sql As String
    Public MySql As String
    Public MyDR As OleDbDataReader
    Public MyDrCódigo As OleDbDataReader
    Public MyDrVerificar As OleDbDataReader
    Public MyDrMovto As OleDbDataReader
    Public MyDrEmpresa As OleDbDataReader
    Public SqlSelecao As String
    Public MyDr1 As OleDbDataReader
    Public MyDrPagto As OleDbDataReader
    Public MyDRClickRecebimento As OleDbDataReader
    Public CodEmpresa As String
    Public NomeDaEmpresa As String
    Public NomeDoUsuário As String
    Public CodigoDoUsuario As String
    Public CodigoDoUsuario1 As String
    Public AtualizaPedido As String

    Public BancoDeDados As String  'Pegar o Caminho
    Public PastaSistema As String  'Pegar o Caminho da pasta para gravar o .HTM
    Public NomeDoBancodeDados As String

    Public Contador As Integer

    Public valorpagto As Boolean
    Public valorpagto2 As Boolean

    'Permissões, cada botão uma variável
    Public Tela As String
    ''' <summary>
    ''' Credenciadora sets this to "0" on load and to "1" when the user cancels or the update fails,
    ''' and callers read it after the form closes.
    ''' </summary>
    Public ws_erro As String
    Public SqlPermissao As String
    Public MyDRPermissao As OleDbDataReader
    '======================
    Public CódigoDaEmpresa As String
    Public PermissãoParaAlterar As Boolean
    Public PermissãoParaExcluir As Boolean
    Public PermissãoParaConsultar As Boolean
    '======================
    Public Descri As String
    Public MyDrTotalizar As OleDbDataReader

    Public cmd2 As OleDbCommand
    Public Mysql2 As String
    Public MyDR2 As OleDbDataReader

    Public ConexaoEmpresa As OleDbConnection
    Public empresarpt As String

    Public da As OleDbDataAdapter
    Public ds As DataSet
    Public dv As DataView
    Public dt As DataTable
    Public LinhasPorPagina As Integer 'Armazenará o número de linhas que cabem em uma página

    Public LinhaAtual As Integer
    Public PosicaoDaLinha As Integer
    Public NovaPosicaoLinha As Integer
    Public fonteTitulo As Font
    Public fonteRodape As Font
    Public fonteNormal As Font
    Public margemEsq As Single
    Public margemSup As Single
    Public margemDir As Single
    Public margemInf As Single
    Public RelatorioTitulo As String
    '---------------------------------
    Public ComparaRegiao As String
    Public OrdemCombo As String

    Public WS_Opção As String

    Public baixaNoPedido As Boolean = False
    Private negValue As Double = -1234
    Public paginaAtual As Integer = 1
    Public buttonColumn As DataGridViewColumn = New DataGridViewColumn()
    '---------------------------------
    Public ws_codlinha As String
    Public ws_CodigoCombo As String
    Public ws_codsetor As String
    Public ws_codmarca As String

    Public mydrcombo As OleDbDataReader

    Public ValorPedido As String
    Public Flag As String
    Public MydrSomarValor As OleDb.OleDbDataReader
    Public sqlpagto As String
    Public MyDrPagto2 As OleDb.OleDbDataReader

    Public DescriçãoOPagamento As String
    Public Cliente As String
    Public Vendedor As String
    Public NúmeroDoPedido As String
    Public Parcelas As String
    Public VezesDeParcelas As String
    Public MyDrCheque As OleDb.OleDbDataReader
    Public Condição As String
    Public VezesParcelasCheque As String
    Public ParcelasCheque As String
    Public ValorParcelado As Double
    Public ObsChx As String
    Public ObsCheque As String


    Public ValortextboxTotalFixo As Double
    Public ValortextboxRecebimento As Double
    Public AddPagto1xCTC As String
    Public AddPagto1xDIN As String
    Public AddPagto1xCHE As String
    Public AddPagto1xOUT As String

    Public ValorPagtoTelaRecebimento As Double
    Public DescriDePagtoTelaRecebimento As String
    Public TipoDoPagtoTelaRecebimento As String
    Public ReceberPago As Boolean

    Public NumPed As String

    Public ArquivoIni As String
    Public x As String
    Public VerificarIni As String
    Public _AtualizaPedidosGrid As String
    Public TempoDeAtualizacaoDePedidos As String
    Public Regime_Simples As Boolean

    Public LinhaGrid As Integer

    Public xXx As String
    Public vx As Integer
    Public troco As Double
    Public troco2 As Double
    Public ValorTotalPedidoTelaRecebimento As Double
    Public TipoDocumento As String

    ''' <summary>
    ''' The Integer 1 is converted on assignment, so this holds the string "1".
    ''' </summary>
    Public LimparAoDoubleClick As String = 1

    Public EscCNPJ As Boolean

    Public numPedido_ As String = String.Empty

    Public LimiteDataBaixados As Date

    ''' <summary>
    ''' Used by log when the folder of the requested file does not exist.
    ''' </summary>
    Private Const Defaultlogfile As String = "C:\log\LOGPDV.dat"

    Public Classe_ImpManual As cImpressaoManual_CupomFiscal = New cImpressaoManual_CupomFiscal()

#End Region

#Region "Funções Diversas"

    ''' <summary>
    ''' Declared Auto with a ByVal String buffer, so the API writes into a buffer that the caller
    ''' has already filled to the needed length.
    ''' </summary>
    Public Declare Auto Function GetPrivateProfileString Lib "Kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String,
    ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Public Declare Auto Function WritePrivateProfileString Lib "Kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    Public Function App_Path() As String
        App_Path = AppDomain.CurrentDomain.BaseDirectory
    End Function

    ''' <summary>
    ''' Returns the key code when it is a digit and 0 otherwise, so a caller can cancel the
    ''' keystroke. For example, 55 ('7') returns 55 and 65 ('A') returns 0.
    ''' </summary>
    Public Function SoNumeros(ByVal tecla As Short) As Short
        If InStr("1234567890", Chr(tecla)) = 0 Then
            SoNumeros = 0
        Else
            '' se a tecla for algum número então o
            '' valor será aceito
            SoNumeros = tecla
        End If
        '' as teclas foram BackSpace, Enter
        '' e Espaço respectivamente
        Select Case tecla
            ' Backspace, Enter and Space always pass, whatever the digit test decided.
            Case 8, 13, 32
                SoNumeros = tecla
        End Select
    End Function

    ''' <summary>
    ''' Same shape as SoNumeros but with an empty list of accepted characters, so only Backspace,
    ''' Enter and Space keep their code.
    ''' </summary>
    Public Function Sonada(ByVal tecla As Short) As Short
        If InStr("", Chr(tecla)) = 0 Then
            Sonada = 0
        Else
            Sonada = tecla
        End If

        Select Case tecla
            Case 8, 13, 32
                Sonada = tecla
        End Select
    End Function

    Public Declare Function GetSystemDirectory Lib "kernel32" Alias _
        "GetSystemDirectoryA" (ByVal lpBuffer As String, _
        ByVal nSize As Integer) As Integer

    Public Declare Function GetWindowsDirectory Lib "kernel32" Alias _
        "GetWindowsDirectoryA" (ByVal lpBuffer As String, _
        ByVal nSize As Integer) As Integer

    ''' <summary>
    ''' Reads one key from estoque.ini in the application folder. VL_Size caps the length of the
    ''' value it can return. As a side effect it sets the global ArquivoIni.
    ''' </summary>
    Public Function Fu_le_Meuini(ByVal VL_Sec As String, _
                ByVal VL_Key As String, ByVal VL_Size As Integer) As String
        Dim VL_Default As String
        Dim VL_Reg As String
        Dim VL_Buffer As Integer
        Dim VL_Erro As Integer
        Dim VL_Temp As String

        'pegar o caminho do arquivo ini
        ArquivoIni = App_Path() & "\estoque.ini"

        On Error GoTo identificador_Erro
        VL_Default = ""
        ' The API writes into this preallocated space, so a value longer than VL_Size characters
        ' is cut off.
        VL_Reg = Space(VL_Size)
        VL_Buffer = Len(VL_Reg)
        VL_Temp = ArquivoIni
        VL_Erro = GetPrivateProfileString(VL_Sec, VL_Key, VL_Default, _
                                            VL_Reg, VL_Buffer, VL_Temp)
        ' The API returns the number of characters it copied, so Left drops the padding. With
        ' VL_Size 50 and a value of "30", the call returns 2 and the result is "30".
        Fu_le_Meuini = Left(VL_Reg, VL_Erro)
        Exit Function

' On any error the result becomes the default value, and execution resumes after the statement
' that failed.
identificador_Erro:
        Fu_le_Meuini = VL_Default
        Resume Next
    End Function

    ''' <summary>
    ''' Appends msg as one line. The file is opened, flushed and closed on every call, so no handle
    ''' stays open between calls.
    ''' </summary>
    Public Sub log(ByVal msg As String, ByVal nomearquivo As String)
        Dim writer As StreamWriter
        If (File.Exists(nomearquivo)) Then
            writer = File.AppendText(nomearquivo)
        Else
            ' If the target file is missing and its folder does not exist either, the message goes
            ' to Defaultlogfile.
            If (Directory.Exists(Path.GetDirectoryName(nomearquivo))) Then
                writer = File.CreateText(nomearquivo)
            Else
                writer = File.AppendText(Defaultlogfile)
            End If
        End If

        writer.WriteLine(msg)
        writer.Flush()
        writer.Close()
    End Sub

#End Region

End Module
End Namespace
