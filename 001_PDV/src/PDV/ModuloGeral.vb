' Holds program-wide state shared by every form and routine: sale, tax, operator and ACBr path
' fields, plus small helpers for currency text boxes, accent stripping and INI access.
' Verificar_ACBR drives the monitor handshake. It locates ACBrMonitor and starts it if no process
' is running. It then sets ArquivoIniACBR, which Fu_le_MeuiniACBR needs before it can read any
' path. After that it exchanges commands by writing ent.txt and waiting for sai.txt. Each reply is
' read through LerLog.log, and the result is taken from ws_ok and Xmotivo. Because these fields
' are module-level, a value set by one call persists for all later callers.
Namespace Pdv
Module ModuloGeral

    Public BancoDados As String
    Public dv As DataView
    Public TipoEmissaoSAT As String
    Public Funcao As Integer
    Public LocalRetorno As String
    Public ArqRetorno As String
    Public RetornoEstendidoHabilitado As Boolean
    Public VF_inifile As String

    Public TipoQuantidade As String
    Public CasasDecimais As String
    Public TipoDesconto As String
    Public Desconto As String
    Public ICMS As String
    Public ws_cpf As String
    Public EmitirSat As Boolean
    Public CaixaAberto As Boolean
    Public Filtro As String

    Public ws_RateioDesconto As Decimal
    Public ws_PercRateioDesconto As Decimal
    Public TipoBcoDados As String
    Public NomeDoBancoDados As String
    Public Modelo As String

    Public tipo As String
    Public Produto As String
    Public Quantidade As String
    Public CodProduto As String
    Public DescriçãoProduto As String
    Public CEST As String
    Public NCM As String
    Public CodBarras As String
    Public Valor As String
    Public ws_Regras As Boolean
    Public CodVendedor As Integer
    Public UtilizarDescrição As Boolean
    Public Permissão As String = "Sim"

    ''' <summary>
    ''' These are filled by Verificar_ACBR from the monitor folder and its INI file, and they keep
    ''' their previous values if that function exits early.
    ''' </summary>
    Public ArquivoIniACBR As String
    Public VL_FileNameACBR As String
    Public PathSaiNfe As String
    Public PathCFe As String
    Public PathEntNfe As String
    Public PathLog As String
    Public PathLogs As String
    Public PathResposta As String
    Public PathAcBrNfeMonitor As String
    Public PathDpec As String
    Public PathCCe As String
    Public PathCan As String
    Public PathEvento As String
    Public PathPDF As String

    ''' <summary>
    ''' Set to True when an ACBrMonitor process is found or the status reply succeeds, and set to
    ''' False when the reply times out or fails.
    ''' </summary>
    Public AcbrAtivo As Boolean

    ''' <summary>
    ''' After each LerLog.log call, Verificar_ACBR reads ws_ok as the success flag and Xmotivo as
    ''' the reply text; for the certificate query, Xmotivo holds the expiry date.
    ''' </summary>
    Public Xmotivo As String
    Public ws_ok As Boolean
    ''' <summary>
    ''' Set before each monitor command to name the request in progress, for example "Ativo",
    ''' "Certificado" or "StatusOperacional".
    ''' </summary>
    Public ws_função As String
    Public Status As String
    Public Autorizado As String
    Public Rejeição As String
    Public Protocolo As String
    Public ws_nota As String
    Public ws_chave As String
    Public Recibo As String
    Public ws_linha As String

    Public NúmeroComanda As String
    Public ws_Item As Integer
    Public ws_DescontoRateado As Decimal
    Public ws_SomatorioDescontos As Decimal
    Public ws_TotItem As Decimal
    Public ws_percIcms As Decimal
    Public ws_ValorParcela As Decimal
    Public ws_TotalParcelas As Decimal
    Public ws_FormaPagamento As String

    Public CódigoOperador As Integer
    Public NomeOperador As String
    Public nomearquivoPdf As String
    Public codcli As Integer
    Public lançamento As Integer


    ''' <summary>
    ''' The return value is the count of characters copied into the buffer, and Fu_le_MeuiniACBR
    ''' uses it to cut the space-padded buffer down to the real value.
    ''' </summary>
    Declare Auto Function GetPrivateProfileString Lib "Kernel32" (
    ByVal lpAppName As String,
    ByVal lpKeyName As String,
    ByVal lpDefault As String,
    ByVal lpReturnedString As String,
    ByVal nSize As Integer,
    ByVal lpFileName As String) As Integer

    Declare Function GetSystemDirectory Lib "kernel32" Alias "GetSystemDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
    Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

    ''' <summary>
    ''' Treats the typed digits as cents. It strips both separators, pads to at least three digits,
    ''' drops one leading zero and divides by 100. For example, "0,05" followed by a typed 7 becomes
    ''' "0057", then "057", then 0.57; "12,34" followed by 5 becomes 12345, which gives 123.45.
    ''' </summary>
    Public Sub TextBoxMoeda(ByRef txt As TextBox)
        '<Descrição:> Função para formatar textbox texto para moeda.
        '<Parâmetros:> [in] txt: TextBox que será formatado.

        Dim LcValor As String = String.Empty
        Dim LdValor As Double = 0

        Try
            LcValor = txt.Text.Replace(",", "").Replace(".", "")
            If LcValor.Equals("") Then
                LcValor = "000"
            End If

            LcValor = LcValor.PadLeft(3, "0")

            ' Only one leading zero is dropped per call, which is enough when each keystroke adds
            ' one digit.
            If LcValor.Length > 3 And LcValor.Substring(0, 1) = "0" Then
                LcValor = LcValor.Substring(1, LcValor.Length - 1)
            End If

            ' Any non-digit character left in the text makes the conversion throw, and the Catch
            ' then shows the message instead of changing the box.
            LdValor = Convert.ToDouble(LcValor) / 100

            txt.Text = String.Format("{0:N}", LdValor)
            ' The caret is moved to the end so the next digit typed is appended on the right.
            txt.SelectionStart = txt.Text.Length
        Catch ex As Exception
            MessageBox.Show(ex.Message, "TextBoxMoeda")
        End Try
    End Sub

    ''' <summary>
    ''' Each accented letter in the table is replaced in both its lowercase and its uppercase form;
    ''' for example, "Ação" becomes "Acao".
    ''' </summary>
    Public Function SubstituiAcentos(ByVal strEntrada As String) As String
        ' funcao para remover acentos de uma string,
        ' Modificada 05/03/01 para tratar caracteres UCASE
        Dim strAcentos As Object(,)
        ' Bounds (2, 24) allow indices 0 to 2 and 0 to 24, but only row 1 (source) and row 2
        ' (target) from column 1 onward are used. Adding a pair means raising the second bound,
        ' since the loop runs to UBound(strAcentos, 2).
        strAcentos = New Object(2, 24) {}

        strAcentos(1, 1) = "á"
        strAcentos(2, 1) = "a"

        strAcentos(1, 2) = "é"
        strAcentos(2, 2) = "e"

        strAcentos(1, 3) = "í"
        strAcentos(2, 3) = "i"

        strAcentos(1, 4) = "ó"
        strAcentos(2, 4) = "o"

        strAcentos(1, 5) = "ú"
        strAcentos(2, 5) = "u"


        strAcentos(1, 6) = "à"
        strAcentos(2, 6) = "a"

        strAcentos(1, 7) = "è"
        strAcentos(2, 7) = "e"

        strAcentos(1, 8) = "ì"
        strAcentos(2, 8) = "i"

        strAcentos(1, 9) = "ò"
        strAcentos(2, 9) = "o"

        strAcentos(1, 10) = "ù"
        strAcentos(2, 10) = "u"


        strAcentos(1, 11) = "ã"
        strAcentos(2, 11) = "a"

        strAcentos(1, 12) = "õ"
        strAcentos(2, 12) = "o"


        strAcentos(1, 13) = "â"
        strAcentos(2, 13) = "a"

        strAcentos(1, 14) = "ê"
        strAcentos(2, 14) = "e"

        strAcentos(1, 15) = "î"
        strAcentos(2, 15) = "i"

        strAcentos(1, 16) = "ô"
        strAcentos(2, 16) = "o"

        strAcentos(1, 17) = "û"
        strAcentos(2, 17) = "u"


        strAcentos(1, 18) = "ä"
        strAcentos(2, 18) = "a"

        strAcentos(1, 19) = "ë"
        strAcentos(2, 19) = "e"

        strAcentos(1, 20) = "ï"
        strAcentos(2, 20) = "i"

        strAcentos(1, 21) = "ö"
        strAcentos(2, 21) = "o"

        strAcentos(1, 22) = "ü"
        strAcentos(2, 22) = "u"

        strAcentos(1, 23) = "ç"
        strAcentos(2, 23) = "c"

        ' The ordinal sign is turned into a space rather than removed, so the string length is
        ' unchanged for it.
        strAcentos(1, 24) = "º"
        strAcentos(2, 24) = " "


        Dim intI As Integer
        For intI = 1 To UBound(strAcentos, 2)
            strEntrada = Replace(strEntrada, strAcentos(1, intI), strAcentos(2, intI))
            strEntrada = Replace(strEntrada, UCase(strAcentos(1, intI)), UCase(strAcentos(2, intI)))
        Next

        SubstituiAcentos = strEntrada
    End Function

    ''' <summary>
    ''' Finds the monitor, starts it if needed, and loads its paths. It then checks that the monitor
    ''' answers and runs either the NFC-e certificate check or the SAT start-up sequence, depending
    ''' on UtilizarNFCe.
    ''' </summary>
    Function Verificar_ACBR()

        PathAcBrNfeMonitor = Fu_le_Meuini("NotaFiscal", "PathAcBrNfeMonitor", 200)
        ' A blank setting falls back to C:\ACBrMonitor.
        If (Trim(PathAcBrNfeMonitor) = "") Then
            PathAcBrNfeMonitor = "C:\ACBrMonitor"
        End If

        ' Exits before any path field is set, so the fields keep whatever values they held before.
        If Dir(PathAcBrNfeMonitor & "\ACBrMonitor.exe", vbNormal) = "" Then
            MsgBox("Pasta " & PathAcBrNfeMonitor & " Não Encontrada, Verificar PathAcBrNfeMonitor no Estoque.ini [NotaFiscal] ", MsgBoxStyle.Critical)
            Exit Function
        End If

        ' ws_erro stays 1 only when no process named ACBrMonitor is found; any running instance
        ' sets AcbrAtivo to True.
        ws_erro = 1
        For Each ws_Processo As Process In Process.GetProcessesByName("ACBrMonitor")
            ws_erro = 0
            AcbrAtivo = True
        Next
        If ws_erro = 1 Then
            If Dir(PathAcBrNfeMonitor & "\ACBrMonitor.exe", vbNormal) <> "" Then
                ' Shell starts the executable without waiting for it, so the sai.txt poll below
                ' also gives the new process time to come up.
                Shell(IO.Path.GetFullPath(Replace(PathAcBrNfeMonitor & "\ACBrMonitor.exe", "\", IO.Path.DirectorySeparatorChar)))
            Else
                MsgBox("Atenção! Monitor de NFe Não Encontrado em : " & PathAcBrNfeMonitor & "\ACBrMonitor.exe, Entrar em Contato com o Suporte.")
            End If
        End If

        If Dir(PathAcBrNfeMonitor & "\ACBrMonitor.ini", vbNormal) = "" Then
            MsgBox("Atenção! Arquivo INI do ACBR, Não Encontrado, Verificar PathAcBrNfeMonitor no Estoque.ini[NotFiscal]", MsgBoxStyle.Critical)
            Exit Function
        End If

        ' Must be assigned before the Fu_le_MeuiniACBR calls below, because that function reads
        ' from ArquivoIniACBR.
        ArquivoIniACBR = PathAcBrNfeMonitor & "\ACBrMonitor.ini"
        PathSaiNfe = PathAcBrNfeMonitor & "\sai.txt"
        PathEntNfe = PathAcBrNfeMonitor & "\ent.txt"
        ' Only the log path is joined to the monitor folder; the other paths are used exactly as
        ' stored in the monitor INI.
        PathLog = PathAcBrNfeMonitor & "\" & Fu_le_MeuiniACBR("ACBrMonitor", "Arquivo_Log", 200)
        PathLogs = Fu_le_MeuiniACBR("Geral", "PathSalvar", 200)
        PathPDF = Fu_le_MeuiniACBR("DANFE", "PathPDF", 200)
        PathResposta = Fu_le_MeuiniACBR("Arquivos", "PathNFe", 200)
        PathEvento = Fu_le_MeuiniACBR("Arquivos", "PathEvento", 200)

        PathCFe = Fu_le_MeuiniACBR("SAT", "PathCFe", 200)
        ' ws_pathCfe is copied before the fallback below, so it keeps the INI value even when that
        ' value is blank.
        ws_pathCfe = PathCFe

        If (PathCFe.Trim = "") Then
            MsgBox("verificar configuração 'PATHCFE' no arquivo de configuração.", MsgBoxStyle.Information)
            PathCFe = "AcBrMonitorPlus\arqs\"

        End If

        ws_função = "Ativo"

        ' sai.txt is cleared before the command is written, because the loop below waits only for
        ' that file to exist and would otherwise read a stale reply.
        LimparLog.logEvento(PathSaiNfe)

        ' 28-06-2018
        MeuLog.log("NFE.ativo", PathEntNfe)

        ' Polls once a second and gives up when Contador reaches 21, about 21 seconds. After a
        ' timeout, the reply is still read below.
        Contador = 0
        Do While Dir(PathSaiNfe) = ""
            Threading.Thread.Sleep(1000)
            Contador += 1
            If Contador > 20 Then
                MsgBox("Monitor ACBR Não esta Ativo " & Xmotivo, MsgBoxStyle.Critical)
                AcbrAtivo = False
                Exit Do
            End If
        Loop


        ' The extra second gives the monitor time to finish writing sai.txt before it is parsed.
        Threading.Thread.Sleep(1000)
        LerLog.log(ws_nota, PathSaiNfe)

        If ws_ok = True Then
            AcbrAtivo = True
        Else
            MsgBox("*** Monitor ACBR Não esta Ativo ***", MsgBoxStyle.Critical)
            AcbrAtivo = False
        End If

        ' 17-06-2018 verificar validade do certificado e informar no titulo da tela
        If Fu_le_Meuini("PDV", "UtilizarNFCe", 3).Trim.ToUpper = "S" Then 'se for NFCe verificar certificado.
            ' NFC-e branch: asks the monitor for the certificate expiry date and waits up to about
            ' 11 seconds (Contador > 10) for the reply.
            ws_ok = False
            ws_função = "Certificado"

            ' 28-06-2018
            LimparLog.log(PathSaiNfe)


            ' 28-06-2018
            MeuLog.log("NFE.CertificadoDataVencimento", PathEntNfe)


            ws_erro = 0
            Contador = 0
            Do While Dir(PathSaiNfe) = ""
                Threading.Thread.Sleep(1000)
                Contador += 1
                If Contador > 10 Then
                    MsgBox("*** Erro na Leitura do Certificado *** " & Xmotivo, MsgBoxStyle.Critical)
                    ws_ok = False
                    Exit Do
                End If
            Loop


            Threading.Thread.Sleep(1000)
            LerLog.log(ws_nota, PathSaiNfe)

            If ws_ok = True Then

                ' Appends the expiry date from Xmotivo to the main window title.
                FrmPrincipal.Text = FrmPrincipal.Text & Space(20) & " *** Validade do Certificado: " & Xmotivo & " ***"

                ' Counts the days from today to expiry. For example, a date 20 days ahead gives
                ' 20, which is below 30 and triggers the warning and the e-mail; a date already
                ' past gives a negative count and also warns. If Xmotivo does not parse as a date,
                ' CType throws out of this function.
                If DateDiff("d", FormatDateTime(Today), FormatDateTime(CType(Xmotivo, DateTime))) < 30 Then
                    MsgBox("Atenção! *** Validade do Certificado: " & Xmotivo & " ***")

                    Dim fEmail As New Email
                    fEmail.EnviaEmail("suporte@empresa.example", Empresa.Fantasia & " - Certificado", "Vencimento do certificado: " & Xmotivo, "", "", "")
                End If

            Else
                MsgBox(" Erro Verificando Validade do Certificado..." & Xmotivo, MsgBoxStyle.Critical)
                MsgBox("Verique se o Certificado esta conectado no Computador.", MsgBoxStyle.Critical)
            End If

        Else

            ' SAT branch: runs three commands in turn (Inicializar, ConsultarSAT,
            ' ConsultarStatusOperacional). Each follows the same steps: clear sai.txt, write
            ' ent.txt, poll, then read the reply.
            FrmPrincipal.TxtDescrição1.Text = "Verificando comunicação com o SAT..."
            FrmPrincipal.Refresh()

            ws_função = "Inicializar"
            ' 28-06-2018
            LimparLog.logEvento(PathSaiNfe)
            ' 28-06-2018
            MeuLog.log("SAT.Inicializar", PathEntNfe)
            ' Waits about 20 seconds, as for the monitor above, for sai.txt.
            Contador = 0
            Do While Dir(PathSaiNfe) = ""
                Threading.Thread.Sleep(1000)
                Contador += 1
                If Contador > 20 Then
                    ws_ok = False
                    Exit Do
                End If
            Loop

            Threading.Thread.Sleep(1000)
            LerLog.log(ws_nota, PathSaiNfe)

            If ws_ok = False Then
                MsgBox("*** ACBrSAT não foi inicializado corretamente ***", MsgBoxStyle.Critical)
            End If

            ' 28-06-2018
            LimparLog.logEvento(PathSaiNfe)

            ' ws_função keeps the value "Inicializar" for the ConsultarSAT request.
            ws_função = "Inicializar"
            '28-06-2018
            LimparLog.logEvento(PathSaiNfe)
            '28-06-2018
            MeuLog.log("SAT.ConsultarSAT", PathEntNfe)
            Contador = 0
            Do While Dir(PathSaiNfe) = ""
                Threading.Thread.Sleep(1000)
                Contador += 1
                If Contador > 20 Then
                    ws_ok = False
                    Exit Do
                End If
            Loop
            Threading.Thread.Sleep(1000)
            LerLog.log(ws_nota, PathSaiNfe)

            ' The reply text is shown either way; only the icon differs between failure and
            ' success.
            If ws_ok = False Then
                MsgBox(Xmotivo, MsgBoxStyle.Critical)
            Else
                MsgBox(Xmotivo, MsgBoxStyle.Information)
            End If
            ' 28-06-2018
            LimparLog.logEvento(PathSaiNfe)

            ws_função = "StatusOperacional"
            '28-06-2018
            LimparLog.logEvento(PathSaiNfe)
            '28-06-2018
            MeuLog.log("SAT.ConsultarStatusOperacional", PathEntNfe)
            Contador = 0
            Do While Dir(PathSaiNfe) = ""
                Threading.Thread.Sleep(1000)
                Contador += 1
                If Contador > 20 Then
                    ws_ok = False
                    Exit Do
                End If
            Loop

            Threading.Thread.Sleep(1000)
            LerLog.log(ws_nota, PathSaiNfe)

            If ws_ok = False Then
                MsgBox("Erro: " & Xmotivo, MsgBoxStyle.Critical)
            End If
            '28-06-2018
            LimparLog.logEvento(PathSaiNfe)
        End If


        ' Clears the status label on both branches, but an early Exit Function above skips this
        ' step.
        FrmPrincipal.TxtDescrição1.Text = ""
        FrmPrincipal.Refresh()


    End Function

    ''' <summary>
    ''' Writes one key to estoque.ini in the application folder and returns the result of
    ''' WritePrivateProfileString.
    ''' </summary>
    Function EscreveIni(ByVal seção As String, chave As String, Valor As String) As String
        Dim filename As String
        filename = App_Path() & "\estoque.ini"
        EscreveIni = WritePrivateProfileString(seção, chave, Valor, filename)
    End Function

    ''' <summary>
    ''' Reads a key from the monitor INI named by ArquivoIniACBR. A missing key or an error returns
    ''' an empty string. Values longer than VL_Size - 1 characters come back truncated. For example,
    ''' a seven-character value in a 200-space buffer returns 7, and Left keeps those 7 characters.
    ''' </summary>
    Function Fu_le_MeuiniACBR(ByVal VL_Sec As String, ByVal VL_Key As String, ByVal VL_Size As Integer) As String
        ' Le o meu ini no windows
        On Error GoTo err


        Dim VL_Default As String, VL_Temp As String, VL_Len As Integer, VL_Return As Integer, VL_File As String
        VL_Default = ""

        VL_Temp = Space(VL_Size)
        VL_Len = Len(VL_Temp)

        VL_File = ArquivoIniACBR

        ' Declare passes the ByVal String as a writable buffer, so the value lands in VL_Temp.
        VL_Return = GetPrivateProfileString(VL_Sec, VL_Key, VL_Default, VL_Temp, VL_Len, VL_File)

        Fu_le_MeuiniACBR = Left(VL_Temp, VL_Return)



        Exit Function
' Any runtime error in the call lands here and returns the empty default.
err:
        Fu_le_MeuiniACBR = VL_Default


    End Function

End Module
End Namespace
