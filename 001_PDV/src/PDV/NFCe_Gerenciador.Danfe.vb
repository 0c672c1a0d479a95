' Prints the DANFE for an authorized NFC-e and archives its PDF and XML by exchanging files with
' an external fiscal component: each command is written as a text line to PathEntNfe through
' MeuLog.log, and the reply is awaited by polling for PathSaiNfe, which LerLinha.LerLinhalog then
' reads. ImprimirDanfe first requests the PDF and copies it into the system PDF folder. Unless
' printing is disabled, it then sends the print command and calls CopiaXMLAutorizados. That method
' copies the XML into a month folder only after VerificarXMLAutorizado accepts it. The steps share
' ws_chave, PathResposta, Contador and ws_ok.
Imports Pdv
Imports Apoio
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Xml
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Threading
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text.HotkeyPrefix
Imports System.Math
Imports System.Security
Imports System.Security.Permissions
Imports System.Windows
Imports System.Xml.Serialization
Imports MessagingToolkit.QRCode.Codec
Imports MessagingToolkit.QRCode.Codec.Data
Namespace Pdv
Partial Public Class NFCe_Gerenciador
    Inherits System.Windows.Forms.Form

    Sub ImprimirDanfe()
        MeuLogObs2.log(Now() & " - Iniciando impressão da Nota " & ListadePedidos.Item(0).número, App_Path() & "LogPDV.dat")

        Me.Cursor = Cursors.WaitCursor

        ' The response XML is named after the access key, so key K gives PathResposta\K-nfe.xml,
        ' the same file later verified and archived.
        PdvModulo.NomeArquivo = PathResposta & "\" & ws_chave & "-nfe.xml"

        ' The wait loop below stops as soon as PathSaiNfe exists, so this call must come before
        ' the command line is written.
        LimparLog2.logEvento(PathSaiNfe)
        ' Both modes ask for the PDF here; the receipt itself is printed further below, only when
        ' the ImprimirDanfe setting allows it.
        If Fu_le_Meuini("NotaFiscal", "ImprimirDanfeSimplificado", 3).Trim.ToUpper = "S" Then
            Dim impcupom As String = Fu_le_Meuini("NotaFiscal", "ImpressoraCupom", 300).Trim

            Dim cupomvias As Integer = 1
            If Val(Fu_le_Meuini("NotaFiscal", "CupomVias", 10).Trim) > 0 Then
                cupomvias = CInt(Val(Fu_le_Meuini("NotaFiscal", "cupomvias", 10).Trim))
            End If

            MeuLog.log("NFE.ImprimirDanfepdf(" & PdvModulo.NomeArquivo & ")", PathEntNfe)
        Else
            MeuLog.log("NFE.ImprimirDanfepdf(" & PdvModulo.NomeArquivo & ")", PathEntNfe)
        End If

        ' Blocks the UI thread in one-second steps until the fiscal component writes its response
        ' file, for at most about 100 tries, as ImprimirDanfeACBR does.
        Contador = 0
        Do While Dir(PathSaiNfe) = ""
            Thread.Sleep(1000)
            Contador += 1
            If Contador > 100 Then Exit Do
        Loop

        ' One more second after the reply file appears, before it is read.
        Thread.Sleep(1000)
        LerLinha.LerLinhalog(PathSaiNfe)

        Me.Cursor = Cursors.Default
        Me.Refresh()

        ' The PDF is copied only if the component left one under PathPDF; a failed copy is only
        ' reported in txtMensagens and does not stop printing.
        Dim PasPDF As String = PastaSistema & "\NFC-e\PDF\"
        If Not Directory.Exists(PasPDF) Then
            Directory.CreateDirectory(PasPDF)
        End If
        If Dir(PathPDF & "\" & ws_chave & "-nfe.pdf") <> "" Then
            Try
                FileCopy(PathPDF & "\" & ws_chave & "-nfe.pdf", PasPDF & ws_chave & "-nfe.pdf")
                MeuLogObs2.log(Now() & " - PDF copiado para pasta autorizados.", App_Path() & "LogPDV.dat")
            Catch ex As Exception
                txtMensagens.Text &= " - PDF não copiado para pasta \NFC-e\PDF\" & vbCrLf
            End Try
        End If

        ' Trimmed and upper-cased, so only "N" in any case or spacing skips printing; an empty or
        ' missing setting prints.
        If UCase(Trim(Fu_le_Meuini("PDV", "ImprimirDanfe", 3))) <> "N" Then
            txtMensagens.Text &= " - Imprimindo Danfe..." & vbCrLf
            MeuLogObs2.log(Now() & " - Imprimindo Danfe...", App_Path() & "LogPDV.dat")
            ' ws_ok is reset so the check after the reply only reports success if it is set again
            ' while this reply is handled.
            ws_ok = False
            Contador = 0

            LimparLog2.logEvento(PathSaiNfe)

            If Fu_le_Meuini("NotaFiscal", "ImprimirDanfeSimplificado", 3).Trim.ToUpper = "S" Then
                Dim impcupom As String = Fu_le_Meuini("NotaFiscal", "ImpressoraCupom", 300).Trim

                Dim cupomvias As Integer = 1
                ' Copies default to 1; a setting of "2" gives 2, while "", "0" or text give 1.
                If Val(Fu_le_Meuini("NotaFiscal", "CupomVias", 10).Trim) > 0 Then
                    cupomvias = CInt(Val(Fu_le_Meuini("NotaFiscal", "cupomvias", 10).Trim))
                End If

                ' With printer "P1" and 2 copies this writes
                ' NFE.ImprimirDanfe(<PathResposta>\<key>-nfe.xml,P1,2,,,,,1).
                MeuLog.log("NFE.ImprimirDanfe(" & PathResposta & "\" & ws_chave & "-nfe.xml," & impcupom & "," & cupomvias & ",,,,,1)", PathEntNfe)
            Else
                MeuLog.log("NFE.ImprimirDanfe(" & PathResposta & "\" & ws_chave & "-nfe.xml)", PathEntNfe)
            End If

            ' Before reading, the wait totals 2 s, then up to about 101 s of polling, then 1 s
            ' more.
            Thread.Sleep(2000)
            Do While Dir(PathSaiNfe) = ""
                Thread.Sleep(1000)
                Contador += 1
                If Contador > 100 Then Exit Do
            Loop

            Thread.Sleep(1000)
            LerLinha.LerLinhalog(PathSaiNfe)

            If ws_ok = True Then
                MeuLogObs2.log(Now() & " - Danfe Impresso.", App_Path() & "LogPDV.dat")
            End If

            LimparLog2.logEvento(PathSaiNfe)
            Me.Refresh()

            ' Archiving happens only inside the print branch, so with ImprimirDanfe set to "N" the
            ' XML is not copied here.
            CopiaXMLAutorizados()

            Me.Cursor = Cursors.Default

        End If

    End Sub

    Public Sub CopiaXMLAutorizados()
        Me.Cursor = Cursors.WaitCursor
        Dim objnfe As New NFe

        Dim Tp_arquivo As String = ws_chave & "-nfe.xml"

        Try
            ' If the response XML is missing, the authorization check is skipped and the copy
            ' below fails into its Catch, which logs the error.
            If File.Exists(PathResposta & "\" & Tp_arquivo) Then
                If Not VerificarXMLAutorizado(PathResposta & "\" & Tp_arquivo) Then
                    MsgBox("Arquivo XML não autorizado, não copiado para pasta Autorizadas:  " & PathResposta & "\" & Tp_arquivo)
                    txtMensagens.Text &= " - Arquivo XML não autorizado, não copiado para pasta Autorizadas: " & PathResposta & "\" & Tp_arquivo & vbCrLf
                    MeuLogObs2.log(Now() & " - Arquivo XML não autorizado, não copiado para pasta Autorizadas: " & PathResposta & "\" & Tp_arquivo, App_Path() & "LogPDV.dat")
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            MsgBox("Erro Localizando Arquivo XML:  " & PathResposta & "\" & Tp_arquivo & " " & Err.Description)
            Exit Sub
        End Try

        txtMensagens.Text &= " - Copiando XML Autorizado: " & vbCrLf
        MeuLogObs2.log(Now() & " - Copiando XML Autorizado. ", App_Path() & "LogPDV.dat")

        Dim PasPDF As String = ""

        ' The folder is named month-year, so month 3 gives a folder named 03-<year> under
        ' NFC-e\Xml.
        PasPDF = PastaSistema & "\NFC-e\Xml\" & Strings.Format(DateAndTime.Month(Today), "00") & "-" & Year(Today) & "\"

        If Not Directory.Exists(PasPDF) Then
            Directory.CreateDirectory(PasPDF)
        End If

        Try
            ' An earlier archived copy for the same key is deleted before copying.
            If File.Exists(PasPDF & "\" & Tp_arquivo) Then File.Delete(PasPDF & "\" & Tp_arquivo)
            FileCopy(PathResposta & "\" & Tp_arquivo, PasPDF & Tp_arquivo)

            txtMensagens.Text &= " - Arquivo XML Copiado para a pasta Enviadas." & vbCrLf
            MeuLogObs2.log(Now() & " - Arquivo XML Copiado para a pasta Enviadas.", App_Path() & "LogPdv.dat")
        Catch ex As Exception
            txtMensagens.Text &= Now() & " - Erro Durante Envio do XML para Pasta Enviadas: " & Err.Description & vbCrLf
            MeuLogObs2.log(Now() & " - Erro Durante Envio do XML para Pasta Enviadas. " & Err.Description, App_Path() & "LogPdv.dat")
        End Try

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Loads the protocol data of the XML and rejects it only when both the reason text and the
    ''' status code differ; status "100" with any message, or the exact message with any status, is
    ''' accepted. A load error shows a message and yields False.
    ''' </summary>
    Public Function VerificarXMLAutorizado(ByVal Path As String)
        Dim objnfe As New NFe

        Try
            If File.Exists(Path) Then
                objnfe.LoadXml(Path)

                If objnfe.infProtNFe.xMotivo <> "Autorizado o uso da NF-e" And objnfe.infProtNFe.sCtat <> "100" Then
                    Return False
                End If
                Return True
            Else
                MsgBox("Arquivo não encontrado em: " & Path, MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            MsgBox("Erro Localizando Arquivo XML: " & Path & " " & Err.Description)
            Return False
        End Try
    End Function

    Private Sub txtMensagens_TextChanged(sender As Object, e As EventArgs) Handles txtMensagens.TextChanged
        ' Skipping blank text keeps SelectionStart from being set to -1 on an empty box.
        If Trim(txtMensagens.Text) = "" Then Return
        ' Moves the caret to the end after each append so ScrollToCaret keeps the newest message
        ' visible.
        txtMensagens.SelectionStart = txtMensagens.Text.Length - 1
        txtMensagens.Focus()
        txtMensagens.ScrollToCaret()
        Show()
    End Sub
End Class
End Namespace
