' Stand-in for the SMTP server Email.EnviaEmail sends through: STARTTLS, AUTH PLAIN/LOGIN, each message kept as a .eml file.
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

''' <summary>
''' Smtp.exe [porta] [certificado.pfx] [pasta]: listens on the port (587), offers STARTTLS with the
''' certificate (made by setup.sh for the host name the PDV names), accepts the accounts of
''' contas.txt (user:password a line) and writes each accepted message to the folder (Mensagens
''' beside the program) as yyyyMMdd-HHmmss-n.eml, with the envelope in X-Envelope headers.
''' </summary>
Module Smtp
    Private Certificado As X509Certificate2
    Private Pasta As String
    Private Contas As New Dictionary(Of String, String)
    Private Contador As Integer

    Sub Main(ByVal a As String())
        Dim Base = AppDomain.CurrentDomain.BaseDirectory
        Dim Porta = If(a.Length > 0, CInt(a(0)), 587)
        Certificado = New X509Certificate2(If(a.Length > 1, a(1), "/etc/pdv-smtp/smtp.pfx"), "")
        Pasta = If(a.Length > 2, a(2), Path.Combine(Base, "Mensagens"))
        Directory.CreateDirectory(Pasta)
        For Each l In File.ReadAllLines(Path.Combine(Base, "contas.txt"))
            If l.Contains(":") Then Contas(l.Substring(0, l.IndexOf(":"c))) = l.Substring(l.IndexOf(":"c) + 1)
        Next
        Dim Escuta As New TcpListener(IPAddress.Any, Porta)
        Escuta.Start()
        Console.WriteLine("SMTP em " & Porta & ", mensagens em " & Pasta)
        Do
            Dim Cliente = Escuta.AcceptTcpClient()
            Dim t As New Thread(Sub() Atender(Cliente)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Private Sub Atender(ByVal Cliente As TcpClient)
        Try
            Using Cliente
                Dim Fluxo As Stream = Cliente.GetStream()
                Dim Leitor As New StreamReader(Fluxo, Encoding.ASCII)
                Dim Escritor As New StreamWriter(Fluxo, Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
                Dim Seguro = False, Autenticado = False
                Dim De = "", Para As New List(Of String)
                Escritor.WriteLine("220 " & Dns.GetHostName() & " ESMTP")
                Do
                    Dim Linha = Leitor.ReadLine()
                    If Linha Is Nothing Then Exit Do
                    Dim Cmd = Linha.Split(" "c)(0).ToUpperInvariant()
                    Select Case Cmd
                        ' HELO gets the same multi-line extension list as EHLO here. RFC 5321 has
                        ' a server answer HELO with a single 250 line and no extensions.
                        Case "EHLO", "HELO"
                            Escritor.WriteLine("250-" & Dns.GetHostName())
                            Escritor.WriteLine(If(Seguro, "250-AUTH PLAIN LOGIN", "250-STARTTLS"))
                            Escritor.WriteLine("250 8BITMIME")
                        Case "STARTTLS"
                            Escritor.WriteLine("220 Ready to start TLS")
                            Dim Ssl As New SslStream(Fluxo, False)
                            Ssl.AuthenticateAsServer(Certificado, False, Global.System.Security.Authentication.SslProtocols.Tls Or Global.System.Security.Authentication.SslProtocols.Tls11 Or Global.System.Security.Authentication.SslProtocols.Tls12, False)
                            Fluxo = Ssl
                            Leitor = New StreamReader(Fluxo, Encoding.ASCII)
                            Escritor = New StreamWriter(Fluxo, Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
                            Seguro = True
                        Case "AUTH"
                            Dim p = Linha.Split(" "c)
                            Dim Usuario = "", Senha = ""
                            If Not Seguro Then
                                Escritor.WriteLine("530 Must issue a STARTTLS command first") : Continue Do
                            ElseIf p.Length > 1 AndAlso p(1).ToUpperInvariant() = "PLAIN" Then
                                If p.Length < 3 Then Escritor.WriteLine("334 ")
                                Dim Partes = Decodificar(If(p.Length > 2, p(2), Leitor.ReadLine())).Split(ChrW(0))
                                If Partes.Length = 3 Then Usuario = Partes(1) : Senha = Partes(2)
                            ElseIf p.Length > 1 AndAlso p(1).ToUpperInvariant() = "LOGIN" Then
                                Escritor.WriteLine("334 VXNlcm5hbWU6")
                                Usuario = Decodificar(Leitor.ReadLine())
                                Escritor.WriteLine("334 UGFzc3dvcmQ6")
                                Senha = Decodificar(Leitor.ReadLine())
                            Else
                                Escritor.WriteLine("504 Unrecognized authentication type") : Continue Do
                            End If
                            Autenticado = Contas.ContainsKey(Usuario) AndAlso Contas(Usuario) = Senha
                            Escritor.WriteLine(If(Autenticado, "235 Authentication successful", "535 Authentication failed"))
                        Case "MAIL"
                            If Not Autenticado Then Escritor.WriteLine("530 Authentication required") : Continue Do
                            De = Endereco(Linha) : Para.Clear()
                            Escritor.WriteLine("250 OK")
                        Case "RCPT"
                            If De = "" Then Escritor.WriteLine("503 MAIL first") : Continue Do
                            Para.Add(Endereco(Linha))
                            Escritor.WriteLine("250 OK")
                        Case "DATA"
                            If Para.Count = 0 Then Escritor.WriteLine("503 RCPT first") : Continue Do
                            Escritor.WriteLine("354 End data with <CR><LF>.<CR><LF>")
                            Dim Corpo As New StringBuilder
                            Do
                                Dim l = Leitor.ReadLine()
                                If l Is Nothing OrElse l = "." Then Exit Do
                                Corpo.Append(If(l.StartsWith(".."), l.Substring(1), l)).Append(vbCrLf)
                            Loop
                            Dim Nome = Path.Combine(Pasta, Now.ToString("yyyyMMdd-HHmmss") & "-" & Interlocked.Increment(Contador) & ".eml")
                            ' The message is stored without the Received trace header that RFC
                            ' 5321 has an SMTP server add to each message it accepts. Only the two
                            ' X-Envelope lines go ahead of the client's data.
                            File.WriteAllText(Nome, "X-Envelope-From: " & De & vbCrLf & "X-Envelope-To: " & String.Join(", ", Para) & vbCrLf & Corpo.ToString())
                            Console.WriteLine("Mensagem de " & De & " para " & String.Join(", ", Para) & ": " & Nome)
                            De = "" : Para.Clear()
                            Escritor.WriteLine("250 OK: queued")
                        Case "RSET"
                            De = "" : Para.Clear()
                            Escritor.WriteLine("250 OK")
                        Case "NOOP" : Escritor.WriteLine("250 OK")
                        Case "QUIT"
                            Escritor.WriteLine("221 Bye")
                            Exit Do
                        Case Else
                            Escritor.WriteLine("502 Command not implemented")
                    End Select
                Loop
            End Using
        Catch ex As Exception
            Console.WriteLine("Conexão encerrada: " & ex.ToString())
        End Try
    End Sub

    Private Function Decodificar(ByVal Base64 As String) As String
        Try
            Return Encoding.UTF8.GetString(Convert.FromBase64String(Base64.Trim))
        Catch ex As FormatException
            Return ""
        End Try
    End Function

    Private Function Endereco(ByVal Linha As String) As String
        Dim i = Linha.IndexOf("<"c), j = Linha.IndexOf(">"c)
        Return If(i >= 0 AndAlso j > i, Linha.Substring(i + 1, j - i - 1), Linha.Substring(Linha.IndexOf(":"c) + 1).Trim)
    End Function
End Module
