' Stand-in for the ACBrMonitor host program: reads each command from ent.txt and answers in sai.txt.
Imports System.Text
Imports System.Threading

''' <summary>
''' Watches ent.txt in its own folder (TXT_Entrada of ACBrMonitor.ini), runs each command line
''' (NFE.*, SAT.*, ECF.*) and writes the reply to sai.txt at once (a temporary file renamed), as
''' the PDV polls for that file and reads it as soon as it appears.
''' </summary>
Public Module Monitor
    Public Pasta As String = AppDomain.CurrentDomain.BaseDirectory
    Public Config As Ini

    <Runtime.InteropServices.DllImport("libc")>
    Private Function open(ByVal Caminho As String, ByVal Modo As Integer) As Integer
    End Function

    <Runtime.InteropServices.DllImport("libc")>
    Private Function dup2(ByVal De As Integer, ByVal Para As Integer) As Integer
    End Function

    Sub Main()
        ' One monitor a folder: the PDV starts one each time it finds none by name, and under mono
        ' the process carries the runtime's name.
        Dim Pid = Path.Combine(Pasta, "ACBrMonitor.pid")
        Dim Outro As Integer
        If File.Exists(Pid) AndAlso Integer.TryParse(File.ReadAllText(Pid).Trim, Outro) AndAlso Outro <> Process.GetCurrentProcess().Id Then
            Dim Cmd = "/proc/" & Outro & "/cmdline"
            If File.Exists(Cmd) AndAlso File.ReadAllText(Cmd).Contains("ACBrMonitor.exe") Then Return
        End If
        File.WriteAllText(Pid, Process.GetCurrentProcess().Id.ToString())
        ' A host program in the background: it lets go of the console of the program that started
        ' it (Shell passes its own), so that one's output ends when it does.
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Dim Nulo = open("/dev/null", 2)
            For Each Fd In {0, 1, 2}
                dup2(Nulo, Fd)
            Next
        End If
        Config = New Ini(Path.Combine(Pasta, "ACBrMonitor.ini"))
        Dim Ent = Path.Combine(Pasta, Config.Ler("ACBrMonitor", "TXT_Entrada", "ent.txt"))
        Do
            If File.Exists(Ent) Then Atender(Ent)
            Thread.Sleep(100)
        Loop
    End Sub

    Private Sub Atender(ByVal Ent As String)
        Dim Texto As String = Nothing
        For i = 1 To 50
            Try
                Texto = File.ReadAllText(Ent)
                ' The program creates ent.txt and then writes its line: a file not yet ending in one is read again later.
                If Not Texto.EndsWith(vbLf) Then Return
                File.Delete(Ent)
                Exit For
            Catch ex As IOException
                Thread.Sleep(50)
            End Try
        Next
        If Texto Is Nothing Then Return
        Config = New Ini(Path.Combine(Pasta, "ACBrMonitor.ini"))
        Dim Resposta As New StringBuilder
        For Each Linha In Texto.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            If Linha.Trim = "" Then Continue For
            Dim r As String
            Try
                r = Executar(Linha.Trim)
            Catch ex As Exception
                r = "ERRO: " & ex.Message
            End Try
            Resposta.Append(r.TrimEnd() & vbCrLf)
            Registrar(Linha.Trim & " -> " & r.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault())
        Next
        Dim Sai = Path.Combine(Pasta, Config.Ler("ACBrMonitor", "TXT_Saida", "sai.txt"))
        Dim Tmp = Sai & ".tmp"
        File.WriteAllText(Tmp, Resposta.ToString(), New UTF8Encoding(False))
        If File.Exists(Sai) Then File.Delete(Sai)
        File.Move(Tmp, Sai)
    End Sub

    ''' <summary>
    ''' "GRUPO.Metodo(arg1,arg2,...)": the closing parenthesis may be missing, as in the PDV's
    ''' NFE.AssinarNfe and NFE.ValidarNfe commands.
    ''' </summary>
    Public Function Executar(ByVal Comando As String) As String
        Dim p = Comando.IndexOf("("c)
        Dim Nome = If(p < 0, Comando, Comando.Substring(0, p)).Trim.ToUpperInvariant()
        Dim Args = ""
        If p >= 0 Then
            Args = Comando.Substring(p + 1)
            If Args.EndsWith(")") Then Args = Args.Substring(0, Args.Length - 1)
        End If
        If Nome.StartsWith("NFE.") Then Return NFe.Executar(Nome.Substring(4), Args)
        If Nome.StartsWith("SAT.") Then Return Sat.Executar(Nome.Substring(4), Args)
        If Nome.StartsWith("ECF.") Then Return Ecf.Executar(Nome.Substring(4), Args)
        Return "ERRO: Comando não reconhecido: " & Comando
    End Function

    Public Sub Registrar(ByVal Texto As String)
        Try
            File.AppendAllText(Path.Combine(Pasta, Config.Ler("ACBrMonitor", "Arquivo_Log", "ACBrMonitor-log.txt")), Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & Texto & vbCrLf)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>
    ''' Windows paths from the PDV (backslashes, any letter case: "nfe\" for the folder NFE) on this
    ''' machine; relative ones from the working folder.
    ''' </summary>
    Public Function Caminho(ByVal p As String) As String
        Dim Completo = Path.GetFullPath(p.Trim.Replace("\"c, Path.DirectorySeparatorChar))
        Dim Atual = Path.GetPathRoot(Completo)
        For Each Parte In Completo.Substring(Atual.Length).Split({Path.DirectorySeparatorChar}, StringSplitOptions.RemoveEmptyEntries)
            Dim Proximo = Path.Combine(Atual, Parte)
            If Not File.Exists(Proximo) AndAlso Not Directory.Exists(Proximo) AndAlso Directory.Exists(Atual) Then
                Dim Igual = Directory.EnumerateFileSystemEntries(Atual).FirstOrDefault(Function(e) String.Equals(Path.GetFileName(e), Parte, StringComparison.OrdinalIgnoreCase))
                If Igual IsNot Nothing Then Proximo = Igual
            End If
            Atual = Proximo
        Next
        Return Atual
    End Function

    ''' <summary>A folder named in ACBrMonitor.ini, created when missing.</summary>
    Public Function PastaIni(ByVal Secao As String, ByVal Chave As String, ByVal Padrao As String) As String
        Dim d = Caminho(Config.Ler(Secao, Chave, Path.Combine(Pasta, Padrao)))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>Amounts as the PDV writes them: "12.50", "12,50" or "1.234,50".</summary>
    Public Function Num(ByVal Texto As String) As Decimal
        If Texto Is Nothing Then Return 0
        Dim t = Texto.Trim
        If t.Contains(",") Then t = t.Replace(".", "").Replace(",", ".")
        Dim v As Decimal
        Decimal.TryParse(t, NumberStyles.Number, CultureInfo.InvariantCulture, v)
        Return v
    End Function

    Public Function Dec(ByVal v As Decimal, Optional ByVal Casas As Integer = 2) As String
        Return v.ToString("0." & New String("0"c, Casas), CultureInfo.InvariantCulture)
    End Function

    Public Function Digitos(ByVal Texto As String) As String
        Return New String(If(Texto, "").Where(AddressOf Char.IsDigit).ToArray())
    End Function

    ''' <summary>Check digit modulo 11 with weights 2 to 9 from the right (access keys, CNPJ).</summary>
    Public Function Modulo11(ByVal Base As String, Optional ByVal PesoMaximo As Integer = 9) As Integer
        Dim Soma = 0, Peso = 2
        For i = Base.Length - 1 To 0 Step -1
            Soma += (AscW(Base(i)) - 48) * Peso
            Peso = If(Peso = PesoMaximo, 2, Peso + 1)
        Next
        Dim Resto = Soma Mod 11
        Return If(Resto < 2, 0, 11 - Resto)
    End Function

    Public Function CpfValido(ByVal Cpf As String) As Boolean
        If Cpf.Length <> 11 OrElse Cpf.Distinct().Count() = 1 Then Return False
        Dim Dv = Function(b As String)
                     Dim s = 0
                     For i = 0 To b.Length - 1
                         s += (AscW(b(i)) - 48) * (b.Length + 1 - i)
                     Next
                     Dim r = (s * 10) Mod 11
                     Return If(r = 10, 0, r)
                 End Function
        Return Dv(Cpf.Substring(0, 9)) = AscW(Cpf(9)) - 48 AndAlso Dv(Cpf.Substring(0, 10)) = AscW(Cpf(10)) - 48
    End Function

    Public Function CnpjValido(ByVal Cnpj As String) As Boolean
        If Cnpj.Length <> 14 OrElse Cnpj.Distinct().Count() = 1 Then Return False
        Return Modulo11(Cnpj.Substring(0, 12)) = AscW(Cnpj(12)) - 48 AndAlso Modulo11(Cnpj.Substring(0, 13)) = AscW(Cnpj(13)) - 48
    End Function

    ''' <summary>A date as this machine's short date, with two-digit day and month (the PDV reads it with CDate).</summary>
    Public Function DataLocal(ByVal d As Date) As String
        Dim f = CultureInfo.CurrentCulture.DateTimeFormat
        Dim Ordem = f.ShortDatePattern.ToLowerInvariant().Where(Function(c) "dmy".Contains(c)).Distinct()
        Return String.Join(f.DateSeparator, Ordem.Select(Function(c) d.ToString(If(c = "d"c, "dd", If(c = "m"c, "MM", "yyyy")), CultureInfo.InvariantCulture)))
    End Function

    ''' <summary>A counter kept in a file beside the program (protocols, receipts).</summary>
    Public Function ProximoNumero(ByVal Nome As String) As Long
        Dim f = Path.Combine(Pasta, Nome & ".dat")
        Dim n As Long = 0
        If File.Exists(f) Then Long.TryParse(File.ReadAllText(f).Trim, n)
        n += 1
        File.WriteAllText(f, n.ToString())
        Return n
    End Function
End Module

''' <summary>
''' An INI file read the way the monitor's own reader does: sections and keys without regard to
''' case or surrounding spaces ("UF =", "[emitente] "), the last of a repeated key wins.
''' </summary>
Public Class Ini
    Private ReadOnly Secoes As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Ordem As New List(Of String)

    Public Sub New(ByVal Arquivo As String)
        If Not File.Exists(Arquivo) Then Return
        Dim Atual As Dictionary(Of String, String) = Nothing
        For Each l In File.ReadAllLines(Arquivo, Encoding.UTF8)
            Dim t = l.Trim
            If t.StartsWith("[") AndAlso t.Contains("]") Then
                Dim s = t.Substring(1, t.IndexOf("]"c) - 1).Trim
                If Not Secoes.ContainsKey(s) Then
                    Secoes(s) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    Ordem.Add(s)
                End If
                Atual = Secoes(s)
            ElseIf Atual IsNot Nothing AndAlso t.Contains("=") Then
                Dim i = t.IndexOf("="c)
                Atual(t.Substring(0, i).Trim) = t.Substring(i + 1).Trim
            End If
        Next
    End Sub

    Public Function Ler(ByVal Secao As String, ByVal Chave As String, Optional ByVal Padrao As String = "") As String
        Dim s As Dictionary(Of String, String) = Nothing, v As String = Nothing
        If Secoes.TryGetValue(Secao, s) AndAlso s.TryGetValue(Chave, v) AndAlso v <> "" Then Return v
        Return Padrao
    End Function

    Public Function Tem(ByVal Secao As String) As Boolean
        Return Secoes.ContainsKey(Secao)
    End Function

    ''' <summary>Numbered sections: Produto001, Produto002 ... (also PAG001, Pagto001).</summary>
    Public Function Numeradas(ByVal Prefixo As String) As List(Of String)
        Return Ordem.Where(Function(s) s.StartsWith(Prefixo, StringComparison.OrdinalIgnoreCase) AndAlso s.Length > Prefixo.Length AndAlso s.Substring(Prefixo.Length).All(AddressOf Char.IsDigit)).ToList()
    End Function
End Class
