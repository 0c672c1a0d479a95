' Builds an HTML email with a fixed sender and a blind copy to a fixed address, attaches a PDF
' when a path is given, and sends it over SMTP with SSL on port 587. A send failure is shown in a
' message box and gives False; a successful send gives True.
Namespace Pdv
Public Class Email

    Public ws_anexoEmail As Net.Mail.Attachment
    Public Mailmsg As New System.Net.Mail.MailMessage

    Private ws_erro As Integer

    Public Function EnviaEmail(Destino As String, Assunto As String, Mensagem As String, Anexo As String, _
                               AnexoPDF As String, Docto As String)
        ' The flag is reset on each call so that only this send's outcome decides the result.
        ws_erro = 0

        Dim Host As String = "smtplw.com.br"
        Dim RemetenteEmail As String = "sistema@envios.empresa.example"


        If Assunto = "" Then
            MsgBox("Informe o assunto do email ...!!!", 64, "Envia Email")
            Exit Function
        End If

        ' MailAddress rejects an empty or malformed Destino before the Try block, so that error is
        ' not caught here.
        Mailmsg.To.Add(New Net.Mail.MailAddress(Destino))
        Mailmsg.Bcc.Add(New Net.Mail.MailAddress("sistema@empresa.example"))

        Mailmsg.From = New Net.Mail.MailAddress(RemetenteEmail)
        Mailmsg.IsBodyHtml = True
        Mailmsg.Subject = Assunto

        ' Anexa o arquivo PDF no email:
        If AnexoPDF.Length > 0 Then
            ' The file is read from this path, so it must exist when the attachment is created.
            Mailmsg.Attachments.Add(New Net.Mail.Attachment(AnexoPDF))
        End If

        Mailmsg.Body = Mensagem


        Dim Cliente As New Net.Mail.SmtpClient(Host)
        Cliente.Credentials = New Net.NetworkCredential("SMTP_USER", "SMTP_PASSWORD")
        Cliente.EnableSsl = True
        Cliente.Port = "587"

        ' 10 × 60 × 1000 = 600000 ms, which is ten minutes.
        Cliente.Timeout = 10 * 60 * 1000

        Try
            Cliente.Send(Mailmsg)
        Catch ex As Exception
            MsgBox("Erro Durante Envio de Email. " & Err.Description, MsgBoxStyle.Critical)
            ws_erro = 1
        Finally
            ' Both objects are disposed whether or not the send succeeded. Mailmsg is disposed
            ' here, so EnvioEmail creates a new Email for each send.
            Cliente.Dispose()
            Mailmsg.Dispose()
        End Try

        Return ws_erro = 0

    End Function

End Class
End Namespace
