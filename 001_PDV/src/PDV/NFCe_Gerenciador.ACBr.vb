' Issues invoices through an external monitor program that exchanges text commands by files. Each
' step calls LimparLog2 on the response path PathSaiNfe, writes a command such as NFE.CriarNFe to
' PathEntNfe with MeuLog.log, polls until a file exists at PathSaiNfe, then passes it to a reader;
' results come back through shared fields such as ws_ok and Xmotivo. ProcessarNotaACBR runs
' create, sign, validate and send in that fixed order and then records the outcome in the fatura
' and pedidos tables and on Fatura. VerificarUltimaNota prepares the next number in ws_nota, and
' the print and PDF routines use the same exchange. All of this state lives in shared fields, so
' two of these calls must not overlap.
Imports System.Drawing.Printing
Imports BarcodeLib.Barcode
Imports System.Drawing.Imaging
Imports System.Net.Mail
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Xml
Imports System.Xml.XPath
Imports Pdv.Model
Namespace Pdv
Partial Public Class NFCe_Gerenciador
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the highest número in fatura for the series chosen by Modelo, adds one and pads it to
    ''' eight digits in ws_nota. For example, a maximum of 1234 gives "00001235", and an empty
    ''' series (NULL maximum) gives "00000001".
    ''' </summary>
    Public Sub VerificarUltimaNota()
        Conexao = New OleDb.OleDbConnection(ConnectionString)
        If Conexao.State = ConnectionState.Closed Then
            Conexao.Open()
        End If

        ' Both database branches build the same SQL text, so only Modelo changes the query: "55"
        ' counts rows whose natureza is not NFC-e, and any other model counts NFC-e rows.
        If Modelo = "55" Then
            If TipoBcoDados = "SQL" Then
                MySql = "select max(número) as UltimaNota from fatura where natureza <> 'NFC-e' "
            Else
                MySql = "select max(número) as UltimaNota from fatura where natureza <> 'NFC-e' "
            End If
        Else
            If TipoBcoDados = "SQL" Then
                MySql = "select max(número) as UltimaNota from fatura where natureza ='NFC-e' "
            Else
                MySql = "select max(número) as UltimaNota from fatura where natureza ='NFC-e' "
            End If
        End If
        Try
            cmd = New OleDb.OleDbCommand(MySql, Conexao)
            ' CloseConnection makes closing the reader close Conexao as well; the Finally also
            ' closes it when an exception skips MyDR.Close.
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            ' An aggregate query without GROUP BY returns one row even when nothing matches, so an
            ' empty series arrives as DBNull rather than as a failed Read.
            If MyDR.Read Then
                If IsDBNull(MyDR.Item("UltimaNota")) Then
                    ws_nota = Format(1, "00000000")
                Else
                    NumeroDaNOta = MyDR.Item("UltimaNota") + 1
                    ws_nota = NumeroDaNOta.ToString("00000000")
                End If

            Else
                MsgBox("Erro Durante Leitura da Tabela Fatura.", vbCritical)
            End If
            MyDR.Close()
        Catch ex As Exception
            MsgBox("Erro Durante Leitura da Tabela Fatura: " & Err.Description, vbCritical)
        Finally
            Conexao.Close()
        End Try


    End Sub

    ''' <summary>
    ''' Asks the monitor to print the receipt from "&lt;chave&gt;-nfe.xml" under
    ''' RespostasDanfe\Autorizadas in the monitor folder, taken from the ini key
    ''' NotaFiscal/PathAcBrNfeMonitor. It waits up to about 101 seconds for the reply and hands that
    ''' reply to LerLog together with the key.
    ''' </summary>
    Public Sub ImprimirDanfeACBR(ByVal chave As String)
        Me.Cursor = Cursors.WaitCursor
        ws_função = "Imprimir"
        Me.Refresh()
        Contador = 0
        txtMensagens.Text = txtMensagens.Text + " - Imprimindo Danfe..." & vbCrLf
        ' LimparLog2 is called on the response path before the command is written, because the
        ' loop below treats any file at that path as this command's reply.
        LimparLog2.log(PathSaiNfe)
        MeuLog.log("NFE.ImprimirDanfe(" & Fu_le_Meuini("NotaFiscal", "PathAcBrNfeMonitor", 200).Trim & "\RespostasDanfe\Autorizadas\" & chave & "-nfe.xml)", PathEntNfe)
        'esperar criar
        While Dir(PathSaiNfe) = ""
            Threading.Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then
                Exit While
            End If
        End While
        ' The file can appear before its content is complete; this fixed pause comes before the
        ' read.
        System.Threading.Thread.Sleep(1000)
        LerLog.log(chave, PathSaiNfe)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sends four monitor commands in order (create from nfe\&lt;ws_Nota&gt;.txt, sign, validate,
    ''' send) and sets ws_ok to False before each one, so each check reflects only that step. A
    ''' failure to create or sign ends the method, while a failure to validate is reported and
    ''' sending still goes ahead. After sending, a rejection is written to fatura and pedidos,
    ''' mirrored to the search grid, e-mailed and the method returns; success writes the same
    ''' fields, copies the XMLs and prints.
    ''' </summary>
    Public Sub ProcessarNotaACBR(ByVal ws_Nota As String)

        ws_ok = False
        ws_erro = 0

        Me.Cursor = Cursors.WaitCursor
        LimparLog2.logEvento(PathSaiNfe)
        'CRIAR NFe
        ws_função = "CriarSefaz"
        ' Only this command uses the sale's TXT; signing, validating and sending name
        ' PathLogs\<ws_chave>-nfe.xml, so ws_chave must hold this note's key by then.
        MeuLog.log("NFE.CriarNFe(" & App_Path() & "nfe\" & ws_Nota & ".txt)", PathEntNfe)
        System.Threading.Thread.Sleep(1000)
        ' Each wait below ends when the monitor writes a response, or after 100 tries as in the
        ' print routine; ws_ok then stays False.
        Contador = 0
        While Dir(PathSaiNfe) = ""
            System.Threading.Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then Exit While
        End While
        ' ws_ok and Xmotivo are read right after this call, which is where the step's outcome
        ' comes from.
        LerLog_NFCe.log(ws_Nota, PathSaiNfe)
        txtMensagens.Text = txtMensagens.Text + " - Criando NFC-e no sefaz..." & vbCrLf
        Me.Show()
        If Not ws_ok Then
            Me.Cursor = Cursors.Default
            txtMensagens.Text = txtMensagens.Text + " - " & Xmotivo & vbCrLf
            MsgBox(Xmotivo)
            Me.Refresh()
            Exit Sub
        End If

        If Not ws_ok Then
            Me.Cursor = Cursors.Default
            txtMensagens.Text = txtMensagens.Text + " - " & Xmotivo & vbCrLf

            MeuLogObs2.log(Now & " - Erro: " & Xmotivo, App_Path() & "LogPDV.dat")
            Me.Refresh()
            Exit Sub
        End If
        ws_função = "Assinar"
        txtMensagens.Text = txtMensagens.Text + " - Assinando XML..." & vbCrLf
        ws_ok = False
        LimparLog2.logEvento(PathSaiNfe)
        MeuLog.log("NFE.AssinarNfe(" & PathLogs & "\" & ws_chave & "-nfe.xml)", PathEntNfe)
        'esperar criar
        Contador = 0
        While Dir(PathSaiNfe) = ""
            System.Threading.Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then Exit While
        End While
        LerLog_NFCe.log(ws_Nota, PathSaiNfe)
        If Not ws_ok Then
            Me.Cursor = Cursors.Default
            txtMensagens.Text = txtMensagens.Text + " - Erro ao Assinar. " & Xmotivo & vbCrLf
            MeuLogObs2.log(Now & " - Erro ao Assinar.", App_Path() & "LogPDV.dat")
            Me.Refresh()
            Exit Sub
        End If
        If ws_ok Then
            Me.Refresh()
        End If
        Me.Cursor = Cursors.WaitCursor
        ws_função = "Validar"
        txtMensagens.Text = txtMensagens.Text + " - Validando XML.." & vbCrLf
        ws_ok = False
        LimparLog2.logEvento(PathSaiNfe)
        MeuLog.log("NFE.ValidarNfe(" & PathLogs & "\" & ws_chave & "-nfe.xml)", PathEntNfe)
        Contador = 0
        While Dir(PathSaiNfe) = ""
            System.Threading.Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then Exit While
        End While
        LerLog_NFCe.log(ws_Nota, PathSaiNfe)
        ' A validation failure is only reported and logged here; the send step below runs either
        ' way.
        If Not ws_ok Then
            txtMensagens.Text = txtMensagens.Text + " - Erro ao Validar." & vbCrLf
            MeuLogObs2.log(Now & " - Erro ao Validar.", App_Path() & "LogPDV.dat")
        Else
            txtMensagens.Text = txtMensagens.Text + " - Nota Validada." & vbCrLf
            MeuLogObs2.log(Now & " - Nota Validada.", App_Path() & "LogPDV.dat")
        End If
        Me.Refresh()

        Me.Cursor = Cursors.WaitCursor
        ws_função = "Enviar"
        txtMensagens.Text = txtMensagens.Text + " - Enviando XML para Autorização..." & vbCrLf
        Me.Refresh()
        ws_ok = False
        Rejeição = False
        ' Protocolo e recibo vêm só da resposta deste envio (uma rejeição não traz protocolo).
        Protocolo = ""
        Recibo = ""
        LimparLog2.logEvento(PathSaiNfe)
        MeuLog.log("NFE.EnviarNfe(" & PathLogs & "\" & ws_chave & "-nfe.xml,1,1,0,1,1)", PathEntNfe)
        Contador = 0
        While Dir(PathSaiNfe) = ""
            ' This wait polls every two seconds, so it gives up after about 202 seconds instead of
            ' about 101.
            System.Threading.Thread.Sleep(2000)
            Contador = Contador + 1
            If Contador > 100 Then Exit While
        End While
        ' A number starting with "65" reaches the reader as the six characters from position 3;
        ' for example "65001234" gives "001234". Any other number is passed whole.
        If Mid(ws_Nota, 1, 2) = "65" Then
            LerLog_NFCe.log(Mid(ws_Nota, 3, 6), PathSaiNfe)
        Else
            LerLog_NFCe.log(ws_Nota, PathSaiNfe)
        End If
        Me.Cursor = Cursors.Default


        ' If ws_ok is still False after the send step, for any reason, the note also takes this
        ' rejected path.
        If Rejeição Or ws_ok = False Then
            txtMensagens.Text = txtMensagens.Text + " - NFC-e Rejeitada: " & Xmotivo & vbCrLf
            Me.Refresh()
            MsgBox("Rejeição: " & Xmotivo, vbCritical)
            MeuLogObs2.log(Now & " - Nota Fiscal Rejeitada: " & Xmotivo, App_Path() & "LogPDV.dat")

            txtMensagens.Text = txtMensagens.Text + " - Atualizando Informações em Fatura(Rejeitada)...." & vbCrLf
            MeuLogObs2.log(Now & " - Atualizando Informações em Fatura(Rejeitada)....", App_Path() & "LogPDV.dat")
            Conexao = New OleDb.OleDbConnection(ConnectionString)

            If Conexao.State = ConnectionState.Closed Then
                Conexao.Open()
            End If
            Try
                ' OleDb binds "?" parameters by position, not by name, so the AddWithValue calls
                ' must stay in the order chave, Recibo, Motivo, Protocolo, Status, número.
                MySql = " update fatura set chave =?,Recibo=?,Motivo=?,Protocolo=?,Status=? where número =?"
                cmd = New OleDb.OleDbCommand(MySql, Conexao)
                ' In this rejected branch a trailing space is appended to chave, Recibo, Protocolo
                ' and Status; the authorized update below appends an empty string.
                cmd.Parameters.AddWithValue("@chave", ws_chave & " ")
                cmd.Parameters.AddWithValue("@Recibo", Recibo & " ")
                cmd.Parameters.AddWithValue("@Motivo", Xmotivo & "")
                cmd.Parameters.AddWithValue("@Protocolo", Protocolo & " ")
                cmd.Parameters.AddWithValue("@Status", Status & " ")
                cmd.Parameters.AddWithValue("@numero", ws_Nota & "")
                cmd.ExecuteNonQuery()

            Catch ex As Exception
                txtMensagens.Text = txtMensagens.Text + " - Erro Atualizando Informações em Fatura(Rejeitada): " + Err.Description & vbCrLf
                MeuLogObs2.log(Now & " - Erro Atualizando Informações em Fatura(Rejeitada): " & Err.Description, App_Path() & "LogPDV.dat")

            End Try
            Try
                MySql = " update pedidos set chave =?,Motivo=?,numnota=?,faturaemissão=? where número =?"
                cmd = New OleDb.OleDbCommand(MySql, Conexao)
                cmd.Parameters.AddWithValue("@chave", ws_chave & " ")
                ' Here pedidos.Motivo gets at most the first 50 characters of the reason; the
                ' authorized path stores the reason whole.
                cmd.Parameters.AddWithValue("@Motivo", Mid(Xmotivo, 1, 50) & "")
                cmd.Parameters.AddWithValue("@numnota", ws_Nota & "")
                ' faturaemissão gets the first ten characters of ws_DataEmissão here, but
                ' Fatura.Emissão on the authorized path.
                cmd.Parameters.AddWithValue("@faturaemissao", Mid(ws_DataEmissão, 1, 10) & "")
                ' The order row is matched by the número of the first entry in ListadePedidos.
                cmd.Parameters.AddWithValue("@numero", ListadePedidos.Item(0).número)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                txtMensagens.Text = txtMensagens.Text + " - Erro Atualizando Informações em Fatura(Rejeitada): " + Err.Description & vbCrLf
                MeuLogObs2.log(Now & " - Erro Atualizando Informações em Pedidos: " & ListadePedidos.Item(0).número & " " & Err.Description, App_Path() & "LogPDV.dat")

            End Try
            Me.Refresh()
            ' Copies the saved values onto the in-memory Fatura so that later screens see the same
            ' state as the table.
            Fatura.Recibo = Recibo
            Fatura.Motivo = Xmotivo
            Fatura.Protocolo = Protocolo
            Fatura.Status = Status

            ' When the emission started from the order search screen, the selected grid row is
            ' updated in place, and the flag is cleared so that a later emission leaves the grid
            ' alone.
            If TipoEmissaoSAT = "Busca" Then
                frmProcurarPedido.DataGridProcuraPed.SelectedRows(0).Cells("chave").Value = ws_chave
                frmProcurarPedido.DataGridProcuraPed.SelectedRows(0).Cells("Nota").Value = Fatura.Número
                frmProcurarPedido.DataGridProcuraPed.SelectedRows(0).Cells("cupom").Value = Fatura.Número
                frmProcurarPedido.DataGridProcuraPed.SelectedRows(0).Cells("emissão").Value = Fatura.Emissão
                frmProcurarPedido.DataGridProcuraPed.SelectedRows(0).Cells("Motivo").Value = Xmotivo
                TipoEmissaoSAT = ""

            End If
            ' A rejection also sends a notice e-mail built from the company trade name, the note
            ' number and the reason.
            Dim MeuEmail As New Email
            MeuEmail.EnviaEmail("suporte@empresa.example", Empresa.Fantasia & " - NFC-e com erro", "NFC-e " & Fatura.Número & " com erro: <br><br>" & vbCrLf & vbCrLf & Xmotivo, "", "", "")
            Conexao.Close()
            ' Leaves before the authorized path below; the connection has been closed just above.
            Exit Sub
        End If
        If ws_ok Then
            txtMensagens.Text = txtMensagens.Text + " - Nota autorizada..." & vbCrLf
            Me.Show()
            MeuLogObs2.log(Now & " - Nota Autorizada " & Xmotivo, App_Path() & "LogPDV.dat")
            Me.Refresh()
        End If


        MeuLogObs2.log(Now & " - Atualizando Informações em Fatura....", App_Path() & "LogPDV.dat")
        Conexao = New OleDb.OleDbConnection(ConnectionString)

        If Conexao.State = ConnectionState.Closed Then
            Conexao.Open()
        End If
        Try
            ' Same positional parameter order as the rejected update, but with no trailing spaces.
            MySql = " update fatura set chave =?,Recibo=?,Motivo=?,Protocolo=?,Status=? where número =?"
            cmd = New OleDb.OleDbCommand(MySql, Conexao)
            cmd.Parameters.AddWithValue("@chave", ws_chave & "")
            cmd.Parameters.AddWithValue("@Recibo", Recibo & "")
            cmd.Parameters.AddWithValue("@Motivo", Xmotivo & "")
            cmd.Parameters.AddWithValue("@Protocolo", Protocolo & "")
            cmd.Parameters.AddWithValue("@Status", Status & "")
            cmd.Parameters.AddWithValue("@numero", ws_Nota & "")
            cmd.ExecuteNonQuery()
            txtMensagens.Text = txtMensagens.Text + " - Atualizando informações em fatura..." & vbCrLf
        Catch ex As Exception
            txtMensagens.Text = txtMensagens.Text + " - Erro atualizando informações em Fatura: " + Err.Description & vbCrLf
            MeuLogObs2.log(Now & " - Erro Atualizando Informações em Fatura: " & Err.Description, App_Path() & "LogPDV.dat")

        End Try
        Try
            MySql = " update pedidos set chave =?,Motivo=?,numnota=?,faturaemissão=? where número =?"

            cmd = New OleDb.OleDbCommand(MySql, Conexao)
            cmd.Parameters.AddWithValue("@chave", ws_chave & " ")
            cmd.Parameters.AddWithValue("@Motivo", Xmotivo & "")
            cmd.Parameters.AddWithValue("@numnota", ws_Nota & "")
            cmd.Parameters.AddWithValue("@faturaemissao", Fatura.Emissão & "")
            cmd.Parameters.AddWithValue("@numero", ListadePedidos.Item(0).número)
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MeuLogObs2.log(Now & " - Erro Atualizando Informações em Pedidos: " & ListadePedidos.Item(0).número & " " & Err.Description, App_Path() & "LogPDV.dat")

        End Try

        Fatura.Recibo = Recibo
        Fatura.Motivo = Xmotivo
        Fatura.Protocolo = Protocolo
        Fatura.Status = Status

        If TipoEmissaoSAT = "Busca" Then
            frmProcurarPedido.DataGridProcuraPed.SelectedRows(0).Cells("chave").Value = ws_chave
            frmProcurarPedido.DataGridProcuraPed.SelectedRows(0).Cells("Nota").Value = Fatura.Número
            frmProcurarPedido.DataGridProcuraPed.SelectedRows(0).Cells("cupom").Value = Fatura.Número
            frmProcurarPedido.DataGridProcuraPed.SelectedRows(0).Cells("emissão").Value = Fatura.Emissão
            frmProcurarPedido.DataGridProcuraPed.SelectedRows(0).Cells("Motivo").Value = Xmotivo
            TipoEmissaoSAT = ""
        End If

        Me.Cursor = Cursors.Default
        ' Lets the form repaint before the file copying and printing that follow.
        Application.DoEvents()

        CopiaXMLAutorizados()
        ' The SAT/PerguntarParaImprimir value is trimmed and uppercased, so "s" or " S" also makes
        ' it ask first; any other value prints without asking.
        If Fu_le_Meuini("SAT", "PerguntarParaImprimir", 3).Trim.ToUpper = "S" Then
            If MsgBox("Deseja Imprimir o Cupom SAT ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = vbYes Then
                ImprimirDanfe()
            End If
        Else
            ImprimirDanfe()
        End If
        ' In contingency ImprimirDanfe runs once more, so up to two copies are printed.
        If Contingencia Then
            ImprimirDanfe()
        End If

        txtMensagens.Text = ""
        Conexao.Close()

    End Sub



    ''' <summary>
    ''' Asks the monitor to render a PDF from PathResposta\&lt;ws_chave&gt;-nfe.xml and passes the
    ''' reply to LerLinha. After a further six seconds it archives PathPDF\&lt;Nomexml with "xml"
    ''' replaced by "pdf"&gt; into PastaSistema\NFE\PDF\&lt;MM-YYYY&gt;\.
    ''' </summary>
    Private Sub CriarPDF(ByVal Nomexml As String, ByVal chave As String)
        txtMensagens.Text = txtMensagens.Text & "Gerando PDF..." & vbCrLf
        Me.Show()
        MeuLogObs2.log(Now & " - Gerando PDF. " & Err.Description, App_Path() & "LogPedidosServer.dat")
        NomeArquivo = PathResposta & "\" & ws_chave & "-nfe.xml"
        MeuLog.log("NFE.ImprimirDanfePdf(" & NomeArquivo & ")", PathEntNfe)
        System.Threading.Thread.Sleep(2000)
        ' This wait has no try limit, so the method goes on only once a reply file exists.
        While (Dir(PathSaiNfe) = "")
            System.Threading.Thread.Sleep(1000)
        End While
        System.Threading.Thread.Sleep(3000)
        LerLinha.LerLinhalog(PathSaiNfe)
        System.Threading.Thread.Sleep(6000)
        Dim ws_pastaPDFArquivados As String
        ' The month is padded to two digits, so March gives a folder named "03-" followed by the
        ' four-digit year.
        ws_pastaPDFArquivados = PastaSistema & "\NFE\PDF\" & Format(Month(Today), "00") & "-" & Year(Today) & "\"
        If Not Directory.Exists(ws_pastaPDFArquivados) Then
            Directory.CreateDirectory(ws_pastaPDFArquivados)
        End If
        ' Replace changes every case-sensitive "xml" in the name; for example "abc-nfe.xml"
        ' becomes "abc-nfe.pdf".
        Nomexml = Replace(Nomexml, "xml", "pdf")
        If File.Exists(PathPDF & "\" & Nomexml) Then
            If File.Exists(ws_pastaPDFArquivados & "\" & Nomexml) Then
                File.Delete(ws_pastaPDFArquivados & "\" & Nomexml)
            End If
            Try
                FileCopy(PathPDF & "\" & Nomexml, ws_pastaPDFArquivados & Nomexml)

            Catch ex As Exception
                txtMensagens.Text = txtMensagens.Text & "Erro ao criar PDF..." & vbCrLf

            End Try


        Else
            ' If the PDF is not in PathPDF, the user is told and nothing is archived.
            MsgBox("PDF não encontrado em " & PathPDF, MsgBoxStyle.Information)
        End If


    End Sub

End Class
End Namespace
