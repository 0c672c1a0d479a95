' Reads a text result file line by line and turns its contents into shared status values, using a
' parsing rule chosen by the current value of ws_função. The caller sets ws_função first, then
' calls log, then reads ws_ok and Xmotivo and, for some operations, ws_chave, ws_erro,
' NomeArquivoSat, NomeArquivoSatCancel or Rejeição. Each branch looks for substrings such as "OK",
' "ERRO", "Arquivo" or "CodigoDeRetorno" and then leaves the sub. The Finally block closes the
' reader on every exit from the Try. If the file is absent, only Xmotivo is cleared and a message
' box is shown.
Imports System.IO
Namespace Pdv
Public Class LerLog
    ''' <summary>
    ''' Parses the file named by nomearquivo and sets the shared status values. msg is not read. Any
    ''' exception from reading or parsing escapes to the caller after the Finally closes the reader.
    ''' </summary>
    Public Shared Sub log(ByVal msg As String, ByVal nomearquivo As String)

        Dim ler As StreamReader
        Dim x As String


        ' Only Xmotivo is reset here. ws_ok, ws_chave and the other values keep what earlier calls
        ' left in them wherever a branch does not assign them.
        Xmotivo = ""


        If File.Exists(nomearquivo) Then

            ' Uses the StreamReader default encoding, UTF-8, with byte-order-mark detection.
            ler = New StreamReader(nomearquivo)
            Try

            'Este loop irá ler todas as linhas no arquivo
            Do While Not ler.EndOfStream

                ' The outcome comes from the first line only: ws_ok is True when that line
                ' contains "OK" anywhere. Every following line is then appended to Xmotivo,
                ' separated by single spaces.
                If ws_função = "Status" OrElse {"TesteECF", "AbreCupom", "VendeItem", "Totalizar", "Pagamento", "FechaCupom"}.Contains(ws_função) Then
                    x = ler.ReadLine()

                    If x.Contains("OK") Then
                        ws_ok = True
                        Xmotivo = x
                    Else
                        ws_ok = False
                        Xmotivo = x
                    End If
                    ' This Do runs at least once. On a one-line file ReadLine returns Nothing, and
                    ' the concatenation adds only a trailing space.
                    Do

                        x = ler.ReadLine()
                        Xmotivo += " " + x
                    Loop While Not ler.EndOfStream
                    ler.Close()
                    Exit Sub

                End If

                ' Works like the branch above, except that on success Xmotivo keeps just 11
                ' characters starting at the fourth one, because Mid is 1-based.
                If ws_função = "Certificado" Then

                    x = ler.ReadLine()

                    If x.Contains("OK") Then
                        ws_ok = True
                        Xmotivo = Mid(x, 4, 11)
                    Else
                        ws_ok = False
                        Xmotivo = x
                    End If
                    Do

                        x = ler.ReadLine()
                        Xmotivo += " " + x
                    Loop While Not ler.EndOfStream
                    ler.Close()
                    Exit Sub

                End If

                ' Lines are skipped until one contains "OK" or "ERRO". Reading the last line of
                ' the file ends the sub unless that line contains "ERRO".
                If ws_função = "CriarEnviarCFe" Then

                        Do
                            x = ler.ReadLine()
                            If ler.EndOfStream = True AndAlso Not x.Contains("ERRO") Then
                                ler.Close()
                                Exit Sub
                            End If
                            ' After the first "OK" line, every later line except the last is
                            ' checked. The end-of-stream test runs before the checks, so the final
                            ' line is read but never examined.
                            If x.Contains("OK") Then
                                Do
                                    x = ler.ReadLine()
                                    If ler.EndOfStream = True Then
                                        ler.Close()
                                        Exit Sub
                                    End If

                                    If x.Contains("Emitido com sucesso") Then 'VERIFICA EM QUALQUER LINHA
                                        ws_ok = True
                                        Xmotivo = Mid(x, 1, 64)
                                    End If

                                    If x.Contains("Arquivo") AndAlso Len(x) > 20 Then 'VERIFICA EM QUALQUER LINHA
                                        ' Keeps everything from the ninth character on. The length
                                        ' test skips short lines that only mention the word.
                                        NomeArquivoSat = Mid(x, 9)
                                        ' IndexOf is 0-based and Mid is 1-based, so this takes the
                                        ' 44 characters just before ".xml". For example, with
                                        ' ".xml" at index 60, Mid starts at 17, which covers
                                        ' indexes 16 to 59. The line must have ".xml" at index 44
                                        ' or later, or Mid gets a start below 1 and throws.
                                        ws_chave = Mid(x, x.IndexOf(".xml") - 43, 44)
                                    End If

                                    If x.Contains("CodigoDeRetorno") Then 'VERIFICA EM QUALQUER LINHA

                                        ' Characters 17 to 20 are the four characters after a
                                        ' 16-character prefix, which is "CodigoDeRetorno" plus one
                                        ' separator when the line starts with that word. Codes
                                        ' other than 6000 and 6010 leave ws_ok as it was.
                                        If Mid(x, 17, 4) = "6000" Then 'NFE AUTORIZADO
                                            ws_ok = True
                                            Xmotivo = Mid(x, 1, 64)
                                        End If

                                        If Mid(x, 17, 4) = "6010" Then 'NFE EM CONTINENCIA
                                            ws_ok = False
                                            Xmotivo = Mid(x, 1, 64)
                                        End If
                                    End If

                                    If x.Contains("Resultado") Then
                                        ' Appends from the tenth character to the end, which is
                                        ' the text after the nine letters of "Resultado" when the
                                        ' line starts with that word.
                                        Xmotivo += " " + Mid(x, 10, x.Length)
                                    End If
                                Loop While Not ler.EndOfStream
                                ler.Close()
                                Exit Sub
                            End If
                        If x.Contains("ERRO") Then 'VERIFICA EM QUALQUER LINHA
                            ' The error line is kept whole, followed by a line break. Every
                            ' remaining line is then appended with no separator. ws_erro = 1 and
                            ' an empty ws_chave mark the failure for the caller.
                            Xmotivo = Trim(Mid(x, 1, Len(x))) + vbCrLf
                            ws_chave = ""
                            ws_erro = 1
                            Do

                                x = ler.ReadLine()
                                Xmotivo += x
                            Loop While Not ler.EndOfStream
                            ler.Close()
                            Exit Sub
                        End If
                    Loop While Not ler.EndOfStream

                    ler.Close()
                    Exit Sub

                End If

                'CANCELAR CUPOM FISCAL
                If ws_função = "CancelarCFe" Then

                    ' Uses the same scan as CriarEnviarCFe: lines are skipped until one contains
                    ' "OK" or "ERRO", and reaching the last line ends the sub unless that line has
                    ' "ERRO".
                    Do
                        x = ler.ReadLine()
                        If ler.EndOfStream = True AndAlso Not x.Contains("ERRO") Then
                            ler.Close()
                            Exit Sub
                        End If
                        If x.Contains("OK") Then
                            ' The fixed success text is set only when this exact phrase is on the
                            ' "OK" line. A plain "OK" line leaves Xmotivo and ws_ok unchanged at
                            ' this point.
                            If x.Contains("OK: Evento registrado e vinculado a NF-e") Then 'VERIFICA EM QUALQUER LINHA
                                Xmotivo = "Cancelado, Evento registrado e vinculado a NF-e"
                                ws_ok = True
                            End If
                            Do
                                x = ler.ReadLine()
                                If ler.EndOfStream = True Then
                                    ler.Close()
                                    Exit Sub
                                End If
                                ' The match ignores case. Only lines after a "[CANCELAMENTO]"
                                ' header are searched for the file name, the result and the return
                                ' code.
                                If x.ToUpper.Contains("[CANCELAMENTO]") Then
                                    ' This loop has no condition of its own and ends only when the
                                    ' stream ends. As a result, a second section after the header
                                    ' is never reached by the outer loops.
                                    Do
                                        x = ler.ReadLine()
                                        If ler.EndOfStream = True Then
                                            ler.Close()
                                            Exit Sub
                                        End If
                                        If x.Contains("Arquivo") AndAlso Len(x) > 20 Then 'VERIFICA EM QUALQUER LINHA
                                            ' The file name and the key are cut out the same way
                                            ' as in CriarEnviarCFe: from the ninth character on,
                                            ' and the 44 characters before ".xml".
                                            NomeArquivoSatCancel = Mid(x, 9)

                                            ws_chave = Mid(x, x.IndexOf(".xml") - 43, 44)
                                        End If

                                        If x.Contains("Resultado") Then
                                            ' Takes up to 57 characters starting at the 29th.
                                            Xmotivo = Mid(x, 29, 57)
                                        End If

                                        If x.Contains("CodigoDeRetorno") Then 'VERIFICA EM QUALQUER LINHA
                                            ' 7000 sets success, while 7007 and 6010 set failure.
                                            ' Any other code leaves ws_ok as the earlier lines set
                                            ' it.
                                            If Mid(x, 17, 4) = "7000" Then 'NFE AUTORIZADO
                                            ws_ok = True
                                            End If

                                            If Mid(x, 17, 4) = "7007" Then
                                                ws_ok = False
                                            End If
                                            If Mid(x, 17, 4) = "6010" Then 'NFE EM CONTINENCIA
                                                ws_ok = False
                                            End If
                                        End If

                                    Loop
                                End If
                            Loop While Not ler.EndOfStream
                            ler.Close()
                            Exit Sub
                        End If

                        If x.Contains("ERRO") Then 'VERIFICA EM QUALQUER LINHA
                            Xmotivo = Trim(Mid(x, 1, Len(x))) + vbCrLf
                            ws_chave = ""
                            ws_erro = 1
                            Do

                                x = ler.ReadLine()
                                Xmotivo += x
                            Loop While Not ler.EndOfStream
                            ler.Close()
                            Exit Sub
                        End If
                    Loop While Not ler.EndOfStream

                    ler.Close()
                    Exit Sub

                End If
                ' Every line overwrites ws_ok, so the result reflects only whether the last line
                ' contains "OK".
                If ws_função = "ImprimirExtratoVenda" Then

                    Do

                        x = ler.ReadLine()

                        If x.Contains("OK") Then
                            ws_ok = True
                        Else
                            ws_ok = False
                        End If
                    Loop While Not ler.EndOfStream
                    ler.Close()
                    Exit Sub

                End If

                If ws_função = "ImprimirPDF" Then

                    Do

                        x = ler.ReadLine()

                        ' The first "OK" line ends the sub at once. The Finally closes the reader
                        ' even though Close is not called here.
                        If x.Contains("OK") Then
                            ws_ok = True
                            Xmotivo = "Arquivo Gerado."
                            Exit Sub
                        Else
                            ws_ok = False
                        End If
                    Loop While Not ler.EndOfStream
                    ler.Close()
                    Exit Sub

                End If


                ' As in ImprimirExtratoVenda, only the last line decides ws_ok.
                If ws_função = "ExtrairLog" Then

                    Do

                        x = ler.ReadLine()

                        If x.Contains("OK") Then
                            ws_ok = True
                        Else
                            ws_ok = False
                        End If
                    Loop While Not ler.EndOfStream
                    ler.Close()
                    Exit Sub

                End If

                ' Later lines override earlier ones, so the outcome depends on which of an error
                ' line or a file line comes last. A file where neither appears leaves ws_ok
                ' unchanged.
                If ws_função = "GerarPDFSAT" Then
                    Do

                        x = ler.ReadLine()
                        If x.ToUpper.Contains("ERRO") Then
                            ws_ok = False
                            Xmotivo = x
                        End If
                        If x.Contains("Arquivo") AndAlso Len(x) > 20 Then
                            ws_ok = True
                            NomeArquivoSat = Mid(x, 9)
                        End If
                    Loop While Not ler.EndOfStream

                    ler.Close()
                    Exit Sub
                End If

                ' This branch reads one line per pass of the outer loop. A line with neither "OK"
                ' nor "ERRO" is skipped, and the next pass reads the following line, until a match
                ' is found or the stream ends.
                If ws_função = "ImprimirExtratoResumido" Then

                    x = ler.ReadLine()
                    If x.Contains("OK") Then
                        ws_ok = True
                        Exit Sub
                    ElseIf x.Contains("ERRO") Then
                        ' Rejeição is only ever set to True here and is never cleared by this sub.
                        Rejeição = True
                        ws_ok = False
                        Xmotivo = x
                        Exit Sub
                    End If

                End If

                ' Lines are read one per pass of the outer loop until one contains "OK". If none
                ' does, ws_ok keeps its previous value.
                If ws_função = "Encerrar" Then

                    x = ler.ReadLine()

                    If x.Contains("OK") Then
                        ws_ok = True
                        Exit Sub
                    End If

                End If

                ' Each line overwrites ws_ok and Xmotivo, so the last line decides the result. A
                ' line with "OK" still counts as failure if it also has "ERRO" in any case.
                If ws_função = "Inicializar" Then
                    Do

                        x = ler.ReadLine()

                        If x.Contains("OK") Then
                            If x.ToUpper.Contains("ERRO") Then
                                ws_ok = False
                            Else
                                ws_ok = True
                            End If
                            Xmotivo = x
                            If Not ler.EndOfStream Then Continue Do
                        Else
                            ws_ok = False
                            Xmotivo = x
                        End If
                        If ler.EndOfStream = True Then
                            ler.Close()
                            Exit Sub
                        End If
                    Loop
                    ler.Close()
                    Exit Sub

                End If

                If ws_função = "StatusOperacional" Then
                    Do

                        x = ler.ReadLine()

                        ' Only lines after the first "OK" line are checked, and the last line of
                        ' the file is not examined. This branch only ever sets ws_ok to False, so
                        ' a clean status keeps the previous value.
                        If x.Contains("OK") Then

                            Do
                                x = ler.ReadLine()

                                If ler.EndOfStream = True Then
                                    ler.Close()
                                    Exit Sub
                                End If

                                If x.ToUpper.Contains("CERT_VENCIMENTO") Then
                                    ' The last 10 characters are converted with CDate under the
                                    ' current culture, and a tail that is not a date throws. A
                                    ' warning is raised when the date is less than 60 days from
                                    ' today. For example, a date 59 days away triggers it, while
                                    ' 60 days away does not.
                                    If CDate(Right(x, 10)) < Today.AddDays(60) Then
                                        ' Mid(x, 17, 10) takes the 10 characters after the
                                        ' 16-character "CERT_VENCIMENTO=" prefix for the message.
                                        Xmotivo = "ATENÇÃO! DATA DE VENCIMENTO DO CERTIFICADO DIGITAL DO APARELHO SAT: " +
                                                   Mid(x, 17, 10) + ", ESTÁ PRÓXIMA DO VENCIMENTO, VERIFICAR TROCA DO EQUIPAMENTO."
                                        ws_ok = False
                                    End If
                                End If
                                If x.ToUpper.Contains("STATUS_LAN") Then
                                    ' The whole line must match exactly after uppercasing. Extra
                                    ' spaces or text around it prevent the match. A later warning
                                    ' replaces an earlier one in Xmotivo.
                                    If x.ToUpper = "STATUS_LAN=NAO_CONECTADO" Then
                                        Xmotivo = "Atenção! verificar cabo de rede desconetado, equipamento pode ser bloqueado."
                                        ws_ok = False
                                    End If
                                End If
                                If x.ToUpper.Contains("ESTADO_OPERACAO") Then
                                    If x.ToUpper = "ESTADO_OPERACAO=BLOQUEADO" Then
                                        Xmotivo = "Atenção! Equipamento encontra-se bloqueado, entrar em contato com o suporte."
                                        ws_ok = False
                                    End If
                                End If

                            Loop

                        End If

                    Loop While Not ler.EndOfStream

                    ler.Close()
                    Exit Sub


                End If

                ' If the first line is also the last, the sub ends with ws_ok unchanged. Otherwise
                ' ws_ok comes from the first line, and Xmotivo holds the last later line that
                ' contains "Arquivo".
                If ws_função = "GerarPDFExtratoVenda" Then

                    x = ler.ReadLine()
                    If ler.EndOfStream = True Then
                        ler.Close()
                        Exit Sub
                    End If

                    If x.Contains("OK") Then
                        ws_ok = True
                    Else
                        ws_ok = False
                    End If
                    Do
                        x = ler.ReadLine()
                        If x.Contains("Arquivo") Then
                            Xmotivo = x
                        End If
                    Loop While Not ler.EndOfStream

                    ler.Close()

                    Exit Sub

                End If

                ' With no Exit Sub, the outer loop keeps reading, and this block runs once per
                ' line. The last line with "OK" or "ERRO" decides. A line containing both counts
                ' as an error because the "ERRO" check runs second.
                If ws_função = "ImprimirExtratoCancelamento" Then

                    x = ler.ReadLine()

                    If x.Contains("OK") Then
                        ws_ok = True
                        Xmotivo = x
                    End If

                    If x.Contains("ERRO") Then
                        Rejeição = True
                        ws_ok = False
                        Xmotivo = x
                    End If

                End If

                If ws_função = "Imprimir" Then
                    ' Starting at False makes a file with neither keyword report failure. The
                    ' "ERRO" test runs after the "OK" test, so a line with both counts as failure,
                    ' and the last matching line wins.
                    ws_ok = False

                    Do
                        x = ler.ReadLine()

                        If x.Contains("OK") Then
                            ws_ok = True
                            Xmotivo = x
                        End If

                        If x.Contains("ERRO") Then
                            ws_ok = False
                            Xmotivo = x
                        End If

                    Loop While Not ler.EndOfStream
                    ler.Close()
                    Exit Sub
                End If
                If ws_função = "Ativo" Then

                    Do

                        x = ler.ReadLine()

                        ' InStr returns a 1-based position, or 0 when absent, so this is the same
                        ' test as Contains. Only the last line decides ws_ok.
                        If InStr(x, "OK") <> 0 Then
                            ws_ok = True
                        Else
                            ws_ok = False
                        End If
                    Loop While Not ler.EndOfStream
                    ler.Close()
                    Exit Sub

                End If


            Loop

            ' Reached when the outer loop ends on the end of the stream.
            ler.Close()

            Exit Sub
            Finally
                ' Closing an already closed StreamReader has no effect, so this runs safely after
                ' the explicit Close calls that come before each Exit Sub.
                ler.Close()
            End Try
        End If

        ' Reached only when the file does not exist, because every path inside the Try ends with
        ' Exit Sub.
        MessageBox.Show("Arquivo não existe")


    End Sub

End Class
End Namespace
