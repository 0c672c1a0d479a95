' Parses the text reply file for a fiscal-document command and reports the outcome through shared
' variables such as ws_ok, Xmotivo, Status, Protocolo, Recibo, chave, ws_chave, Rejeição and
' Autorizado. The caller sets ws_função to the command name before calling, and that value picks
' the one branch that reads the file. Replies are line-oriented, with OK or ERRO markers,
' bracketed section headers and key=value lines whose values are cut out at fixed character
' offsets. The caller reads the shared variables after log returns.
Namespace Pdv
Public Class LerLog_NFCe

    ''' <summary>
    ''' Only Xmotivo is cleared on entry. ws_ok, Status, Protocolo, Recibo, Rejeição, Autorizado and
    ''' the keys keep their earlier values unless the chosen branch assigns them, so a caller that
    ''' needs a fresh result must reset them first.
    ''' </summary>
    Shared Sub log(ByVal msg As String, ByVal nomearquivo As String)
        Xmotivo = ""
        ' A missing file shows a message box and returns with Xmotivo empty and every other result
        ' untouched.
        If System.IO.File.Exists(nomearquivo) Then
            ' Exit Sub from inside this Using still disposes the reader, so branches that return
            ' without calling Close also release the file.
            Using objReader As New System.IO.StreamReader(nomearquivo)
            Dim line As String
            ' ws_função is compared with each command name in turn, and only the matching branch
            ' reads lines. Each branch either returns or drops to the end-of-file test at the
            ' bottom of this loop.
            Do While Not objReader.EndOfStream
                If ws_função = "GNRE" Then
                    ' Every line is scanned. For CStat, Descricao, Protocolo and Recibo the last
                    ' matching line wins.
                    Do
                        line = objReader.ReadLine()
                        If line.Contains("OK") Then
                            ws_ok = True
                        End If
                        ' An ERRO line ends parsing, and it becomes Xmotivo together with every
                        ' following line, each ended with a newline. The end test comes before
                        ' each read, so the loop also stops cleanly when the ERRO line is last.
                        If line.Contains("ERRO") Then
                            ws_ok = False
                            Xmotivo = line & vbNewLine
                            Do
                                If objReader.EndOfStream Then
                                    objReader.Close()
                                    Exit Sub
                                End If
                                line = objReader.ReadLine
                                Xmotivo &= line & vbNewLine
                            Loop
                        End If
                        ' Offsets count the key and its equals sign. For CStat=100, Mid from 7 for
                        ' 3 gives 100. Descricao= and Protocolo= are 10 characters, so their
                        ' values start at 11. Recibo= is 7 characters, so 14 characters are kept
                        ' from 8.
                        If InStr(line, "CStat") Then Status = Mid(line, 7, 3)
                        If InStr(line.ToUpper, "DESCRICAO") Then Xmotivo = Mid(line, 11, Len(line))
                        If InStr(line, "Protocolo") Then Protocolo = Mid(line, 11, Len(line))
                        If InStr(line, "Recibo") Then Recibo = Mid(line, 8, 14)
                    Loop Until objReader.EndOfStream
                    objReader.Close()
                    Exit Sub
                End If
                If ws_função = "Inutilização" Then
                    Do
                        line = objReader.ReadLine
                        ' The first line containing XML= ends parsing, so later lines are never
                        ' read, and earlier lines have already filled the results.
                        If line.ToUpper.Contains("XML=") Then Exit Sub
                        ' A line holding both OK and ERRO ends with ws_ok False, because the ERRO
                        ' test runs second.
                        If line.ToUpper.Contains("OK") Then
                            ws_ok = True
                            Xmotivo = line
                        End If
                        If line.ToUpper.Contains("ERRO") Then
                            ws_ok = False
                            Xmotivo = line
                        End If
                        If InStr(line, "CStat") Then Status = Mid(line, 7, 3)
                        ' XMotivo= is 8 characters and NProt= is 6, so their values start at 9 and
                        ' 7. A later XMotivo line replaces the whole OK or ERRO line stored above.
                        If InStr(line, "XMotivo") Then Xmotivo = Mid(line, 9, Len(line))
                        If InStr(line, "NProt") Then Protocolo = Mid(line, 7, Len(line))
                        ' NomeArquivo= is 12 characters, so the path starts at 13. PathResposta is
                        ' then removed from it, so a value of PathResposta followed by name.xml
                        ' leaves chave as name.xml.
                        If InStr(line.ToUpper, "NOMEARQUIVO") Then
                            chave = Mid(line, 13, line.Length)
                            chave = chave.Replace(PathResposta, "")
                        End If
                    Loop Until objReader.EndOfStream
                    objReader.Close()
                    Exit Sub
                End If
                If ws_função = "CriarSefaz" Then
                    Do
                        line = objReader.ReadLine
                        If line.ToUpper.Contains("OK") Then
                            ' IndexOf is zero-based and Mid is one-based. If -nfe.xml starts at
                            ' zero-based index i, the 44 characters before it sit at one-based
                            ' positions i-43 to i. For i = 60, Mid starts at 17 and returns
                            ' positions 17 to 60. Mid rejects a start below 1, so the line needs
                            ' at least 44 characters before the suffix.
                            ws_chave = Mid(line, line.IndexOf("-nfe.xml") - 43, 44)
                            If Len(ws_chave) = 44 Then
                                ws_ok = True
                            End If
                        End If

                        ' After an ERRO line, Xmotivo gets the trimmed line plus a newline, then
                        ' every remaining line joined with no separator. ws_chave is cleared so
                        ' that a key taken from an earlier OK line is not reported.
                        If line.ToUpper.Contains("ERRO") Then
                            Xmotivo = Trim(Mid(line, 1, Len(line))) & vbNewLine
                            ws_chave = ""
                            ws_erro = 1
                            Do
                                line = objReader.ReadLine
                                Xmotivo &= line
                            Loop Until objReader.EndOfStream
                            objReader.Close()
                            Exit Sub
                        End If
                    Loop Until objReader.EndOfStream
                    objReader.Close()
                    Exit Sub
                End If

                If ws_função = "CriarNFe" Then
                    Do
                        line = objReader.ReadLine
                        ' Unlike CriarSefaz, the key comes from any line holding -nfe.xml, matched
                        ' case-sensitively, with the same offset arithmetic. A slice of the wrong
                        ' length stores the fixed message instead.
                        If line.Contains("-nfe.xml") Then
                            ws_chave = Mid(line, line.IndexOf("-nfe.xml") - 43, 44)
                            If Len(ws_chave) = 44 Then
                                ws_ok = True
                            Else
                                ws_ok = False
                                Xmotivo = "Chave Inválida"
                            End If
                        End If

                        ' ws_chave is not cleared here, so a key found on an earlier line survives
                        ' the error.
                        If line.ToUpper.Contains("ERRO") Then
                            Xmotivo = Trim(Mid(line, 1, Len(line))) & vbNewLine
                            ws_erro = 1
                            Do
                                line = objReader.ReadLine
                                Xmotivo &= line
                            Loop Until objReader.EndOfStream
                            objReader.Close()
                            Exit Sub
                        End If

                    Loop Until objReader.EndOfStream
                    objReader.Close()
                    Exit Sub
                End If

                If ws_função = "Assinar" Then
                    ' The last line carrying OK or ERRO decides ws_ok. An ERRO line also sets
                    ' Rejeição and keeps only that line in Xmotivo.
                    Do
                        line = objReader.ReadLine
                        If line.ToUpper.Contains("OK") Then
                            ws_ok = True
                        End If
                        If line.ToUpper.Contains("ERRO") Then
                            Rejeição = True
                            ws_ok = False
                            Xmotivo = line
                        End If
                    Loop Until objReader.EndOfStream
                    objReader.Close()
                    Exit Sub
                End If

                If ws_função = "Certificado" Then
                    ' One line is read per pass of the outer loop. With OK, Xmotivo keeps the ten
                    ' characters starting at position 5, after the first four.
                    line = objReader.ReadLine
                    If line.ToUpper.Contains("OK") Then
                        Xmotivo = Mid(line, 5, 10)
                        ws_ok = True
                    End If
                    If line.ToUpper.Contains("ERRO") Then
                        Xmotivo = line
                        ws_ok = False
                    End If
                End If
                If ws_função = "CNPJ" Then
                    line = objReader.ReadLine
                    If line.ToUpper.Contains("OK") Then
                        ' With OK, Xmotivo keeps everything from the fifth character on.
                        Xmotivo = Mid(line, 5, Len(line))
                        ws_ok = True
                    End If
                    If line.ToUpper.Contains("ERRO") Then
                        Xmotivo = line
                        ws_ok = False
                    End If
                End If
                If ws_função = "Encerrar" Then
                    ' Only an OK line returns at once. Any other line drops to the end-of-file
                    ' test, and the outer loop reads the next one.
                    line = objReader.ReadLine
                    If line.ToUpper.Contains("OK") Then
                        ws_ok = True
                        Exit Sub
                    End If
                End If

                If ws_função = "BaixarXML" Then
                    ' Lines are skipped up to the [NFE001] header, and any ERRO line met on the
                    ' way is recorded. A reply that ends first returns with whatever was recorded.
                    Do
                        line = objReader.ReadLine
                        If line.ToUpper.Contains("ERRO") Then
                            Xmotivo = line
                            ws_ok = False
                        End If
                        If objReader.EndOfStream Then
                            objReader.Close()
                            Exit Sub
                        End If
                    Loop Until InStr(line.ToUpper, "[NFE001]")
                    ' After the header, the first line containing xMotivo, matched
                    ' case-sensitively, is stored whole with its key. ws_ok then becomes True even
                    ' if an ERRO line was seen before the header.
                    Do
                        line = objReader.ReadLine
                        If objReader.EndOfStream Then
                            objReader.Close()
                            Exit Sub
                        End If
                    Loop Until line.Contains("xMotivo")
                    Xmotivo = line
                    ws_ok = True
                    Exit Sub
                End If
                If ws_função = "Consultar" Then
                    ' Lines are skipped until [CONSULTA]. An ERRO line seen on the way is recorded,
                    ' and a reply without the section ends at its last line.
                    Do
                        line = objReader.ReadLine
                        If line.ToUpper.Contains("ERRO") Then
                            Xmotivo = line
                            ws_ok = False
                        End If
                        If objReader.EndOfStream Then
                            objReader.Close()
                            Exit Sub
                        End If
                    Loop Until InStr(line.ToUpper, "[CONSULTA]")
                    ' ws_ok turns True once the section is found. Only a later ERRO line inside it
                    ' sets ws_ok back to False.
                    ws_ok = True
                    Do
                        line = objReader.ReadLine
                        If line.ToUpper.Contains("ERRO") Then
                            Rejeição = True
                            ws_ok = False
                            Xmotivo = line
                        End If
                        ' ChNFe= is 6 characters, so the key starts at 7. The other offsets match
                        ' the Inutilização branch.
                        If InStr(line, "CStat") Then Status = Mid(line, 7, 3)
                        If InStr(line, "XMotivo") Then Xmotivo = Mid(line, 9, Len(line))
                        If InStr(line, "NProt") Then Protocolo = Mid(line, 7, Len(line))
                        If InStr(line, "ChNFe") Then chave = Mid(line, 7, Len(line))
                    Loop Until objReader.EndOfStream
                    objReader.Close()
                    Exit Sub
                End If

                If ws_função = "Consulta" Then
                    ' The first line decides when it carries OK or ERRO: it is stored and the
                    ' method returns. Otherwise the rest is scanned, and the last ERRO line sets
                    ' Rejeição and ws_ok False. With no ERRO line, ws_ok keeps its prior value.
                    line = objReader.ReadLine
                    If line.ToUpper.Contains("OK") Then
                        Xmotivo = line
                        ws_ok = True
                        objReader.Close()
                        Exit Sub
                    End If

                    If line.ToUpper.Contains("ERRO") Then
                        Xmotivo = line
                        objReader.Close()
                        ws_ok = False
                        Exit Sub
                    End If
                    Do
                        If objReader.EndOfStream Then
                            objReader.Close()
                            Exit Sub
                        End If
                        line = objReader.ReadLine
                        If line.ToUpper.Contains("ERRO") Then
                            Rejeição = True
                            ws_ok = False
                            Xmotivo = line
                        End If
                    Loop Until objReader.EndOfStream
                    objReader.Close()
                    Exit Sub
                End If

                If ws_função = "DistribuicaoDFe" Then
                    ' An ERRO first line returns at once. With OK, the rest is scanned, and lines
                    ' containing xMotivo or ultNSU are stored whole, key included, in Xmotivo and
                    ' WS_Opção. A first line with neither drops through, and the outer loop treats
                    ' the next line as the first.
                    line = objReader.ReadLine
                    If line.ToUpper.Contains("ERRO") Then
                        Rejeição = True
                        ws_ok = False
                        Xmotivo = line
                        Exit Sub
                    End If
                    If line.ToUpper.Contains("OK") Then
                        Do
                            line = objReader.ReadLine
                            If line.Contains("xMotivo") Then
                                Rejeição = False
                                ws_ok = True
                                Xmotivo = line
                            End If
                            If line.Contains("ultNSU") Then
                                Rejeição = False
                                ws_ok = True
                                WS_Opção = line
                            End If
                        Loop Until objReader.EndOfStream
                        objReader.Close()
                        Exit Sub
                    End If
                End If
                If ws_função = "GerarPDF" Then
                    ' One line is read per pass of the outer loop. With several lines, the last
                    ' one carrying OK or ERRO decides.
                    line = objReader.ReadLine
                    If line.ToUpper.Contains("OK") Then
                        ws_ok = True
                        Xmotivo = line
                    End If

                    If line.ToUpper.Contains("ERRO") Then
                        Rejeição = True
                        ws_ok = False
                        Xmotivo = line

                    End If
                End If
                If ws_função = "Validar" Then
                    ' Each ERRO line replaces Xmotivo with itself plus a newline, so only the last
                    ' one is kept. ws_ok follows the last OK or ERRO line.
                    Do
                        line = objReader.ReadLine
                        If line.ToUpper.Contains("OK") Then
                            ws_ok = True
                        End If
                        If line.ToUpper.Contains("ERRO") Then
                            Rejeição = True
                            ws_ok = False
                            Xmotivo = line & vbNewLine
                        End If
                    Loop Until objReader.EndOfStream
                    objReader.Close()
                    Exit Sub
                End If
                If ws_função = "ValidarRegras" Then
                    Do
                        line = objReader.ReadLine
                        If line.ToUpper.Contains("OK") Then
                            ws_ok = True
                        End If

                        ' The first ERRO line is kept. The rest of the file is then read through
                        ' without changing any result, and the method returns.
                        If line.ToUpper.Contains("ERRO") Then
                            Rejeição = True
                            ws_ok = False
                            Xmotivo = line & vbNewLine
                            Do
                                line = objReader.ReadLine
                                If objReader.EndOfStream Then
                                    objReader.Close()
                                    Exit Sub
                                End If
                                If line.Trim = "" Then

                                End If
                            Loop
                        End If
                    Loop Until objReader.EndOfStream
                    objReader.Close()
                    Exit Sub
                End If
                If ws_função = "Enviar" Then

                    line = objReader.ReadLine
                    ' An ERRO first line sets the failure flags, and a one-line reply returns just
                    ' below. A first line without OK drops to the end-of-file test, and the outer
                    ' loop re-runs this branch on the next line.
                    If line.ToUpper.Contains("ERRO") Then
                        Rejeição = True
                        ws_ok = False
                        Xmotivo = line
                    End If
                    If objReader.EndOfStream Then
                        objReader.Close()
                        Exit Sub
                    End If
                    ' With OK, the first stage reads up to the [RETORNO] header and takes CStat,
                    ' up to 17 characters after NProt=, and XMotivo. A motive containing Rejeicao
                    ' or Rejeição marks a rejection, and any other motive counts as success.
                    If line.ToUpper.Contains("OK") Then
                        Do
                            line = objReader.ReadLine
                            If InStr(line, "CStat") Then Status = Mid(line, 7, 3)
                            If InStr(line, "NProt") Then Protocolo = Mid(line, 7, 17)
                            If objReader.EndOfStream Then
                                objReader.Close()
                                Exit Sub
                            End If
                            If InStr(line, "XMotivo") Then
                                If line.Contains("Rejeicao") Or line.Contains("Rejeição") Then
                                    Rejeição = True
                                    ws_ok = False
                                Else
                                    Rejeição = False
                                    ws_ok = True
                                End If
                                Xmotivo = Mid(line, 9, Len(line))
                            End If
                        Loop Until InStr(line.ToUpper, "[RETORNO]")
                        ' The second stage searches for the header of this note's section. On the
                        ' way it takes NRec, keeping 15 characters after the five-character NRec=.
                        Do
                            line = objReader.ReadLine
                            If objReader.EndOfStream Then
                                objReader.Close()
                                Exit Sub
                            End If

                            If InStr(line.ToUpper, "NREC") Then Recibo = Mid(line, 6, 15)


                            ' For a ws_nota starting with 65, the header is built from positions 3
                            ' to 8 through Val, which drops leading zeros: 65000123 gives
                            ' [NFE123]. Other values use Val of the whole ws_nota. Either header
                            ' is matched against the upper-cased line.
                            If Mid(ws_nota, 1, 2) = "65" Then
                                If InStr(line.ToUpper, "[NFE" & Val(Mid(ws_nota, 3, 6)) & "]") Then
                                    ' The line right after the header is discarded. Fields are
                                    ' then read until a line containing DigVal, and the method
                                    ' returns there.
                                    line = objReader.ReadLine
                                    ws_erro = 0
                                    Do
                                        ' ws_erro is cleared once before this loop and set only by a CStat
                                        ' other than 100. Only 100 sets Autorizado.
                                        line = objReader.ReadLine
                                        If objReader.EndOfStream Then
                                            objReader.Close()
                                            Exit Sub
                                        End If
                                        If InStr(line, "XMotivo") Then
                                            If line.Contains("Rejeicao") Or line.Contains("Rejeição") Then
                                                Rejeição = True
                                                ws_ok = False
                                            End If
                                            Xmotivo = Mid(line, 9, Len(line))
                                        End If
                                        If InStr(line, "CStat") Then
                                            Status = Mid(line, 7, 3)
                                            If Status <> "100" Then
                                                ws_erro = 1
                                            Else
                                                Autorizado = True
                                                ws_ok = True
                                            End If
                                        End If
                                        ' NProt keeps 15 characters here, against 17 in the first
                                        ' stage.
                                        If InStr(line, "NProt") Then Protocolo = Mid(line, 7, 15)
                                    Loop Until InStr(line, "DigVal")
                                    objReader.Close()
                                    Exit Sub
                                End If
                            Else
                                ' For other notes, the matching header leaves this search loop and
                                ' hands the rest of the file to the third stage below.
                                If InStr(line.ToUpper, "[NFE" & Val(ws_nota) & "]") Then
                                    Exit Do
                                End If
                            End If
                        Loop
                        ' The third stage applies the same CStat rule as the 65 case, matching
                        ' keys without regard to case. It runs until the end-of-file test returns
                        ' from the method.
                        ws_erro = 0
                        Do
                            line = objReader.ReadLine
                            If objReader.EndOfStream Then
                                objReader.Close()
                                Exit Sub
                            End If
                            If InStr(line.ToUpper, "XMOTIVO") Then
                                If line.ToUpper.Contains("REJEICAO") Or line.ToUpper.Contains("REJEIÇÃO") Then
                                    Rejeição = True
                                    ws_ok = False
                                End If
                                Xmotivo = Mid(line, 9, Len(line))
                            End If
                            If InStr(line.ToUpper, "CSTAT") Then
                                Status = Mid(line, 7, 3)
                                If Status <> "100" Then
                                    ws_erro = 1
                                Else
                                    Autorizado = True
                                    ws_ok = True
                                End If
                            End If
                            If InStr(line.ToUpper, "NPROT") Then Protocolo = Mid(line, 7, 15)
                        Loop
                    End If

                End If
                If ws_função = "Imprimir" Then
                    ' ws_ok starts False, so a reply with no OK line reports failure. The last
                    ' line with OK, matched case-sensitively, or with ERRO sets both ws_ok and
                    ' Xmotivo.
                    ws_ok = False
                    Do
                        line = objReader.ReadLine
                        If line.Contains("OK") Then
                            ws_ok = True
                            Xmotivo = line
                        End If
                        If line.ToUpper.Contains("ERRO") Then
                            ws_ok = False
                            Xmotivo = line
                        End If
                    Loop Until objReader.EndOfStream
                    objReader.Close()
                    Exit Sub
                End If
                If ws_função = "e-mail" Then
                    ' ERRO is matched case-sensitively and OK is not. The OK test runs second, so
                    ' a line containing both counts as success.
                    ws_ok = False
                    Do
                        line = objReader.ReadLine
                        If line.Contains("ERRO") Then
                            ws_ok = False
                            Xmotivo = line
                        End If
                        If line.ToUpper.Contains("OK") Then
                            ws_ok = True
                            Xmotivo = line
                        End If
                    Loop Until objReader.EndOfStream
                    objReader.Close()
                    Exit Sub
                End If

                If ws_função = "Status" Then
                    ' Only the first line is read. Without OK it is appended after a space to
                    ' Xmotivo, which was cleared on entry, so Xmotivo becomes a space, the line
                    ' and a newline.
                    line = objReader.ReadLine
                    If line.Contains("OK") Then
                        Xmotivo = line
                        ws_ok = True
                        Exit Sub
                    Else
                        ws_ok = False
                        Xmotivo &= " " & line & vbNewLine
                        Exit Sub
                    End If
                End If

                If ws_função = "Cancelar" Then
                    line = objReader.ReadLine
                    If line.ToUpper.Contains("ERRO") Then
                        ws_ok = False
                        Xmotivo = line
                        Exit Sub
                    End If
                    ' Lines are skipped until [CANCELAMENTO]. If the header never appears, the
                    ' method returns at end of file with no result set.
                    Do
                        line = objReader.ReadLine
                        If InStr(line.ToUpper, "[CANCELAMENTO]") Then
                            Do
                                line = objReader.ReadLine
                                ' A CStat line counts only when characters 7 to 9 are not roc, so
                                ' a longer key that begins with CStat is not taken as the status.
                                ' 135 or 155 sets ws_ok True, and any other code leaves ws_ok as
                                ' it was.
                                If InStr(line.ToUpper, "CSTAT") AndAlso Mid(line, 7, 3) <> "roc" Then
                                    Status = Mid(line, 7, 3)
                                    If Status = "135" Or Status = "155" Then
                                        ws_ok = True
                                    End If
                                End If
                                ' A later XMotivo line replaces Xmotivo and drops any TpEvento or
                                ' XEvento lines appended so far. Those lines are appended whole,
                                ' after a space.
                                If InStr(line.ToUpper, "XMOTIVO") Then Xmotivo = Mid(line, 9, Len(line))

                                If InStr(line.ToUpper, "NPROT") Then Protocolo = Mid(line, 7, 15)
                                If InStr(line.ToUpper, "TPEVENTO") Then Xmotivo &= " " & line
                                If InStr(line.ToUpper, "XEVENTO") Then Xmotivo &= " " & line
                            Loop Until objReader.EndOfStream
                            objReader.Close()
                            Exit Sub
                        End If
                    Loop Until objReader.EndOfStream
                    objReader.Close()
                    Exit Sub
                End If

                If ws_função = "ConsultaCadastro" Then
                    line = objReader.ReadLine
                    ' Once a line containing OK is found, every later line is appended to Xmotivo
                    ' with a newline. Before that point, each pass of the outer loop tests one
                    ' more line.
                    If InStr(line, "OK") Then
                        ws_ok = True
                        Do
                            line = objReader.ReadLine
                            Xmotivo &= line & vbNewLine
                        Loop Until objReader.EndOfStream
                        objReader.Close()
                        Exit Sub
                    End If
                End If
                If ws_função = "ConsultaCNPJ" Then
                    line = objReader.ReadLine
                    ' Collects the reply exactly as ConsultaCadastro does.
                    If InStr(line, "OK") Then
                        ws_ok = True
                        Do
                            line = objReader.ReadLine
                            Xmotivo &= line & vbNewLine
                        Loop Until objReader.EndOfStream
                        objReader.Close()
                        Exit Sub
                    End If
                End If
                If ws_função = "Ativo" Then
                    ' Ativo, SetVersao and FormaEmissao read one line per pass, so the last line
                    ' decides. A reply of OK followed by one more line without OK ends with ws_ok
                    ' False.
                    line = objReader.ReadLine
                    If InStr(line, "OK") Then
                        ws_ok = True
                    Else
                        ws_ok = False
                    End If
                End If
                If ws_função = "SetVersao" Then
                    line = objReader.ReadLine
                    If InStr(line, "OK") Then
                        ws_ok = True
                    Else
                        ws_ok = False
                    End If
                End If
                If ws_função = "FormaEmissao" Then
                    line = objReader.ReadLine
                    If InStr(line, "OK") Then
                        ws_ok = True
                    Else
                        ws_ok = False
                    End If
                End If

                ' End-of-file test for branches that drop through. While lines remain, the outer
                ' loop runs the same branch again on the next line.
                If objReader.EndOfStream Then
                    objReader.Close()
                    Exit Sub
                End If
            Loop
            ' Reached only for an empty file, since any pass through the loop body returns at the
            ' test above. All results except the cleared Xmotivo then keep their prior values.
            objReader.Close()
            Exit Sub
            End Using

        Else
            MessageBox.Show("Arquivo não existe")
        End If

    End Sub
End Class
End Namespace
