Imports System.Data.OleDb

Namespace Pdv
Partial Public Class frmProcurarPedido
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Verdadeiro quando o pedido não está no caixa ou foi recebido no dia do caixa escolhido
    ''' (data inicial do filtro). Caixax fica com os lançamentos do pedido.
    ''' </summary>
    Public Function VerificarDataDoCaixa(ByVal número As Double) As Boolean
        ' The order number is passed to the lookup as text, so 1234 is searched as "1234"; Caixax
        ' is shared and stays filled after the function returns.
        Caixax = OCaixa.ConsultarcaixaPorDocumento(CStr(número))
        ' A Nothing or empty result is swapped for an empty list, so later code can read
        ' Caixax.Count without a null check, and such an order counts as matching.
        If Caixax Is Nothing OrElse Caixax.Count = 0 Then
            Caixax = New List(Of Model.Caixa)
            Return True
        End If
        ' Only the first entry's date is compared, time ignored: an entry at 23:10 on the filter's
        ' start day matches, one on the next day does not.
        Return Caixax(0).data.Date = dtDataInicialFiltro.Value.Date
    End Function

    ' Relatório de fechamento do caixa do dia do filtro; com WS_Opção = "Operador", só do operador.
    Public Sub FechamentoComOperador()
        ' The operator filter applies only when WS_Opção is exactly "Operador", with the same case
        ' and no spaces.
        ImprimirFechamento(WS_Opção = "Operador")
    End Sub

    ''' <summary>
    ''' Prints all operators whatever WS_Opção holds, yet WS_Opção is still cleared after a printed
    ''' report.
    ''' </summary>
    Public Sub FechamentoSemOperador()
        ImprimirFechamento(False)
    End Sub

    ''' <summary>
    ''' Sums the caixa entries of the filter's start day per DC and Recebimento pair, keeps one text
    ''' line per group and a running balance, then prints them only if the read worked and found
    ''' rows.
    ''' </summary>
    Private Sub ImprimirFechamento(ByVal porOperador As Boolean)
        Dim dia As Date = dtDataInicialFiltro.Value.Date
        Dim linhas As New List(Of String)
        Dim saldo As Decimal = 0
        Dim con As New OleDbConnection(ConnectionString)
        Try
            con.Open()
            ' The operator condition and its parameter are added under the same test, so marks and
            ' parameters always match; OleDb binds them by position, the date first.
            Dim sel As New OleDbCommand("select DC, Recebimento, sum(Valor) as Total from caixa where Data = ?" & If(porOperador, " and operador = ?", "") _
                                      & " group by DC, Recebimento order by DC, Recebimento", con)
            sel.Parameters.AddWithValue("?", dia)
            If porOperador Then sel.Parameters.AddWithValue("?", CStr(CódigoOperador))
            Using leitor = sel.ExecuteReader()
                Do While leitor.Read
                    ' A null sum counts as zero. DC "C" adds to saldo and any other DC subtracts:
                    ' C 100.00 and D 30.00 give 70.00.
                    Dim total As Decimal = If(IsDBNull(leitor("Total")), 0, CDec(leitor("Total")))
                    Dim entrada = CStr(leitor("DC")).Trim.ToUpper = "C"
                    saldo += If(entrada, total, -total)
                    ' The Recebimento name is padded or cut to 26 characters, then comes a sign
                    ' column ("-" for outflows) and the formatted total right-aligned in 14.
                    linhas.Add(Strings.Left(CStr(leitor("Recebimento")).Trim & Space(26), 26) & If(entrada, " ", "-") & FormatNumber(total, 2).PadLeft(14))
                Loop
            End Using
        Catch ex As Exception
            ' After a read error nothing is printed and WS_Opção is left as it was; Finally still
            ' closes the connection.
            MsgBox("Erro lendo o caixa: " & ex.Message, vbCritical)
            Exit Sub
        Finally
            con.Close()
        End Try
        ' No groups means no entries that day (for that operator when filtered), so no empty
        ' report is printed.
        If linhas.Count = 0 Then
            MsgBox("Nenhum lançamento no caixa em " & dia.ToShortDateString, vbInformation)
            Exit Sub
        End If

        Dim Print As New Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer
        Print.DocumentName = "Relatorio de Caixa-" & Format(dia, "dd/MM/yyyy").Replace("/", "-") & "-" & TimeOfDay.ToShortTimeString.Replace(":", "")
        Print.FontName = "Courier New"
        Print.FontBold = True
        Print.Print("Relatório de Caixa")
        Print.Print("Data: " & dia.ToShortDateString & If(porOperador, "  Operador: " & CódigoOperador & " " & NomeOperador, ""))
        Print.Print("------------------------------------------")
        For Each linha In linhas
            Print.Print(linha)
        Next
        Print.Print("------------------------------------------")
        ' "Saldo" plus 22 spaces is 27 characters, the width of the name and sign columns, so the
        ' balance lines up under the totals.
        Print.Print("Saldo" & Space(22) & FormatNumber(saldo, 2).PadLeft(14))
        Print.EndDoc()
        MeuLog.log(String.Format(Now & " - PDV - Relatório de caixa de " & dia.ToShortDateString & " saldo: " & saldo), App_Path() & "LOGPDV.dat")
        ' Reset so a later FechamentoComOperador prints all operators unless WS_Opção is set to
        ' "Operador" again.
        WS_Opção = ""
    End Sub

    ' Os rótulos das teclas fazem o que a tecla faz.
    Private Sub LabelsDasTeclas_Click(sender As Object, e As EventArgs) Handles Label13.Click, Label14.Click, Label15.Click, Label16.Click, Label17.Click, Label18.Click, Label19.Click
        ' The two arrays pair by position: the sender's index in the label array picks the key, so
        ' Label16 (index 3) sends F6. A new label needs the same position in both arrays and a
        ' Handles entry.
        Dim tecla = {Keys.F2, Keys.F3, Keys.F4, Keys.F6, Keys.F7, Keys.F9, Keys.F11}({Label13, Label14, Label15, Label16, Label17, Label18, Label19}.ToList.IndexOf(sender))
        frmProcurarPedido_KeyDown(Me, New KeyEventArgs(tecla))
    End Sub

    Private Sub dtDataInicialFiltro_ValueChanged(sender As Object, e As EventArgs) Handles dtDataInicialFiltro.ValueChanged
        ' When the start date passes the end date, the end moves to the start: start 10th with end
        ' 5th becomes 10th to 10th. An earlier start leaves the end alone.
        If dtDataFinalFiltro.Value.Date < dtDataInicialFiltro.Value.Date Then dtDataFinalFiltro.Value = dtDataInicialFiltro.Value
    End Sub

    Private Sub DataGridProcuraPed_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridProcuraPed.CellDoubleClick
        ' RowIndex -1 is the header, so header double-clicks do nothing; items open only while
        ' radioPedidos is checked.
        If e.RowIndex >= 0 AndAlso radioPedidos.Checked Then ChamaViewItensDoPedido(DataGridProcuraPed.Rows(e.RowIndex).Cells(0).Value)
    End Sub

    ' Delete e as teclas de função na grade vão para o KeyDown do formulário.
    Private Sub DataGridProcuraPed_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridProcuraPed.KeyDown
        ' With KeyPreview on, the form already receives the key, so calling the handler here would
        ' run each key twice.
        If KeyPreview Then Exit Sub
        frmProcurarPedido_KeyDown(Me, e)
    End Sub

    ' Botão direito: o menu da grade age sobre a linha clicada.
    Private Sub DataGridProcuraPed_MouseClick(sender As Object, e As MouseEventArgs) Handles DataGridProcuraPed.MouseClick
        If e.Button <> MouseButtons.Right Then Exit Sub
        ' HitTest returns -1 for a click off the rows, such as on the header or the empty area
        ' below.
        Dim linha = DataGridProcuraPed.HitTest(e.X, e.Y).RowIndex
        If linha < 0 Then Exit Sub
        ' The clicked row replaces the selection, so menu commands that read SelectedRows(0) act
        ' on it.
        DataGridProcuraPed.ClearSelection()
        DataGridProcuraPed.Rows(linha).Selected = True
    End Sub

    ' O menu só abre com um pedido escolhido.
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' Cancelling Opening keeps the menu closed.
        e.Cancel = DataGridProcuraPed.SelectedRows.Count = 0
    End Sub

    ' Cancelar SAT: cancela o CF-e do pedido escolhido.
    Private Sub Button3_Click_1(sender As Object, e As EventArgs) Handles Button3.Click
        If DataGridProcuraPed.SelectedRows.Count = 0 Then MsgBox("Selecionar pedido.", MsgBoxStyle.Critical) : Exit Sub
        Dim linha = DataGridProcuraPed.SelectedRows(0)
        ' A DBNull or blank Chave reads as empty, so an order without a key stops here before the
        ' question.
        Dim chaveCFe = If(IsDBNull(linha.Cells("Chave").Value), "", CStr(linha.Cells("Chave").Value)).Trim
        If chaveCFe = "" Then MsgBox("Pedido sem CF-e.", MsgBoxStyle.Critical) : Exit Sub
        If MsgBox("Confirma cancelamento do CF-e do pedido " & linha.Cells(0).Value & " ?", vbQuestion + vbYesNo) = vbNo Then Exit Sub
        Dim cancelamento As New classGeraCancelamentoSAT
        ' Afterwards the filter runs again so the grid shows the new state.
        cancelamento.GeraCancelamentoSAT(CStr(linha.Cells(0).Value), chaveCFe)
        BotãoFiltrar.PerformClick()
    End Sub

    ' SAT e-mail: o cupom (PDF) do pedido escolhido por e-mail.
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        If DataGridProcuraPed.SelectedRows.Count = 0 Then MsgBox("Selecionar pedido.", MsgBoxStyle.Critical) : Exit Sub
        Dim linha = DataGridProcuraPed.SelectedRows(0)
        Dim chaveCFe = If(IsDBNull(linha.Cells("Chave").Value), "", CStr(linha.Cells("Chave").Value)).Trim
        If chaveCFe = "" Then MsgBox("Pedido sem cupom fiscal.", MsgBoxStyle.Critical) : Exit Sub
        Dim nfce = Fu_le_Meuini("PDV", "UtilizarNFCe", 3).Trim.ToUpper = "S"
        ' The name follows the UtilizarNFCe setting: with "S" it is key plus "-nfe.pdf", otherwise
        ' "AD" plus key plus ".pdf", under PathPDF or an empty path when that is Nothing.
        nomearquivoPdf = IO.Path.Combine(If(PathPDF, ""), If(nfce, chaveCFe & "-nfe.pdf", "AD" & chaveCFe & ".pdf"))
        ' O PDF do CF-e ainda não feito (F3) é feito antes do envio.
        If Not nfce AndAlso Not IO.File.Exists(nomearquivoPdf) Then GerarPdfSat()
        EnvioEmail.TxtNúmeroOrçamento.Text = CStr(linha.Cells(0).Value)
        ' Uses the address saved through ToolStripMenuItem1, or empty; ShowDialog waits until the
        ' e-mail form closes.
        EnvioEmail.txtemail.Text = If(txtEmail, "")
        EnvioEmail.ShowDialog()
    End Sub

    ' Inserir e-mail: guarda o e-mail para o envio do cupom.
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        Dim email = InputBox("E-mail do cliente:", "Inserir e-mail", txtEmail)
        ' A cancelled or blank InputBox leaves the stored address unchanged; only a trimmed, valid
        ' address is kept.
        If email.Trim = "" Then Exit Sub
        If Not IsValidEmail(email.Trim) Then MsgBox("E-mail inválido.", MsgBoxStyle.Critical) : Exit Sub
        txtEmail = email.Trim
    End Sub

    ' Consultar NFC-e: situação da nota do pedido escolhido no ACBrMonitor.
    Private Sub ConsultasNFCeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConsultasNFCeToolStripMenuItem.Click
        If DataGridProcuraPed.SelectedRows.Count = 0 Then MsgBox("Selecionar pedido.", MsgBoxStyle.Critical) : Exit Sub
        Dim chaveNFe = If(IsDBNull(DataGridProcuraPed.SelectedRows(0).Cells("Chave").Value), "", CStr(DataGridProcuraPed.SelectedRows(0).Cells("Chave").Value)).Trim
        If chaveNFe = "" Then MsgBox("Pedido sem NFC-e.", MsgBoxStyle.Critical) : Exit Sub
        ws_ok = False
        ws_função = "Status"
        LimparLog.logEvento(PathSaiNfe)
        ' The request goes to PathEntNfe as text; Dir is then polled every second until a normal
        ' file exists at PathSaiNfe, and that file's text is shown as the answer. The window does
        ' not respond while it waits.
        MeuLog.log("NFE.ConsultarNFe(" & chaveNFe & ")", PathEntNfe)
        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
            Threading.Thread.Sleep(1000)
        Loop
        MsgBox(IO.File.ReadAllText(PathSaiNfe), MsgBoxStyle.Information, "Consultar NFC-e")
        LimparLog.logEvento(PathSaiNfe)
    End Sub

    ' Limpar dados da NFC-e: tira do cabeçalho do pedido a chave, o número e o motivo da NFC-e.
    Private Sub LimparDadosDaNFCeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LimparDadosDaNFCeToolStripMenuItem.Click
        If DataGridProcuraPed.SelectedRows.Count = 0 Then MsgBox("Selecionar pedido.", MsgBoxStyle.Critical) : Exit Sub
        Dim número = DataGridProcuraPed.SelectedRows(0).Cells(0).Value
        If MsgBox("Limpar dados da NFC-e do pedido " & número & " ?", vbQuestion + vbYesNo) = vbNo Then Exit Sub
        Dim con As New OleDbConnection(ConnectionString)
        Try
            con.Open()
            ' Only the header row (lançamento 0) is changed; item rows keep their values. Val
            ' turns the cell into a number, so "123" matches 123.
            Dim up As New OleDbCommand("update pedidos set chave = '', numnota = '', Motivo = '' where número = ? and lançamento = 0", con)
            up.Parameters.AddWithValue("?", Val(número))
            up.ExecuteNonQuery()
            MeuLog.log(String.Format(Now & " - PDV - Limpos dados da NFC-e do pedido: " & número), App_Path() & "LOGPDV.dat")
        Catch ex As Exception
            MsgBox("Erro limpando dados da NFC-e: " & ex.Message, vbCritical)
        Finally
            con.Close()
        End Try
        ' The grid is refreshed whether or not the update worked.
        BotãoFiltrar.PerformClick()
    End Sub

End Class
End Namespace
