' Reprints a stored fiscal document for a selected order, and issues NFC-e or SAT documents for
' one or many selected orders. Reprinting and single or batch issuing talk to outside handlers
' through shared module state, mainly NúmeroDoPedido, WS_Opção, ws_cpf and TipoEmissaoSAT. That
' state is set before a dialog or print routine is called and NúmeroDoPedido is reset to 0
' afterwards. The reprint path writes a command into the request file PathEntNfe, then waits for
' the answer file PathSaiNfe and reads it.
Imports System.IO

Namespace Pdv
Partial Public Class frmProcurarPedido
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The guards run in order: a selected row, a result from ConsultarPedido, a key that is not
    ''' DBNull, then a key that is not empty. The DBNull test must come first because the string
    ''' comparison that follows cannot be applied to a DBNull value.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If DataGridProcuraPed.SelectedRows.Count = 0 Then
            MsgBox("Selecionar pedido.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        NúmeroDoPedido = DataGridProcuraPed.SelectedRows(0).Cells(0).Value
        ListadePedidos = Opedidos.ConsultarPedido(NúmeroDoPedido)
        If ListadePedidos Is Nothing = True Then
            MsgBox("Pedido não encontrado.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If IsDBNull(DataGridProcuraPed.SelectedRows(0).Cells("chave").Value) Then
            MsgBox("Pedido não possui chave.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        If DataGridProcuraPed.SelectedRows(0).Cells("chave").Value = "" Then
            MsgBox("Pedido não possui chave.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If MsgBox("Confirmar Reimpressão do SAT:  " & NúmeroDoPedido & " ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        Else

            ' The UtilizarNFCe setting picks the NFC-e reprint. Otherwise the SAT ACBR setting
            ' picks the SAT reprint. If neither is "S", nothing is printed, but the order number
            ' is still reset.
            If Trim(Fu_le_Meuini("PDV", "UtilizarNFCe", 10)) = "S" Then
                If PathCFe.Trim = "" Then
                    PathCFe = Fu_le_Meuini("SAT", "PathCFe", 200)
                End If
                ' Confirmar nome do arquivo 
                If DataGridProcuraPed.SelectedRows(0).Cells("Obs").Value.ToString.Contains("Cancelado") Then
                    ' Obs containing "Cancelado" selects the cancellation event XML, so key K
                    ' gives PathEvento\110111K01-procEventoNFe.xml.
                    NomeArquivoSat = PathEvento & "\" & "110111" & DataGridProcuraPed.SelectedRows(0).Cells("chave").Value.trim & "01-procEventoNFe.xml"
                    WS_Opção = "Cancelado"
                Else
                    ' Other orders use the authorized XML that the monitor keeps, for example
                    ' PathAcBrNfeMonitor\RespostasDanfe\Autorizadas\K-nfe.xml.
                    NomeArquivoSat = PathAcBrNfeMonitor & "\RespostasDanfe\Autorizadas\" & DataGridProcuraPed.SelectedRows(0).Cells("chave").Value.trim & "-nfe.xml"
                    WS_Opção = ""
                End If
                If IO.File.Exists(NomeArquivoSat) = True Then
                    ' ws_ok starts False, so Xmotivo is shown afterwards unless reading the answer
                    ' has set ws_ok to True.
                    ws_ok = False
                    Rejeição = False
                    ws_função = "Imprimir"
                    ' Apagar arquivo de retorno 
                    LimparLog.logEvento(PathSaiNfe)
                    If WS_Opção = "Cancelado" Then
                        Call MeuLog.log("NFE.ImprimirEvento(" & NomeArquivoSat & ")", PathEntNfe)
                    Else
                        Call MeuLog.log("NFE.ImprimirDanfe(" & NomeArquivoSat & ")", PathEntNfe)
                    End If
                    ' The monitor's answer is awaited by checking for the answer file once a
                    ' second, for at most 100 tries, as ImprimirDanfeACBR does.
                    Contador = 0
                    While Dir(PathSaiNfe) = ""
                        Threading.Thread.Sleep(1000)
                        Contador = Contador + 1
                        If Contador > 100 Then Exit While
                    End While
                    ' Ler Retorno 
                    LerLog.log(ws_nota, PathSaiNfe)
                    If ws_ok = False Then
                        MsgBox(Xmotivo)
                    End If
                Else
                    MsgBox("Arquivo XML não localizado." & NomeArquivoSat, MsgBoxStyle.Critical)
                End If
                ' The answer file is cleared again whatever happened, so it is empty for the next
                ' request.
                LimparLog.logEvento(PathSaiNfe)
            Else
                If Trim(Fu_le_Meuini("SAT", "ACBR", 10)) = "S" Then

                    If PathCFe.Trim = "" Then
                        PathCFe = Fu_le_Meuini("SAT", "PathCFe", 200)
                    End If
                    ' Confirmar nome do arquivo 
                    If DataGridProcuraPed.SelectedRows(0).Cells("Obs").Value.trim = "Cancelado" Then
                        ' The folder name comes from the filter's start date, not from the order,
                        ' as a four-digit year followed by a two-digit month. A start date in
                        ' month 7 gives a folder ending in 07, and the file is ADC plus the key.
                        NomeArquivoSat = PathCFe & "\Cancelamentos\" & Strings.Format(Year(dtDataInicialFiltro.Value), "0000") & Strings.Format(Month(dtDataInicialFiltro.Value), "00") & "\ADC" & DataGridProcuraPed.SelectedRows(0).Cells("chave").Value & ".xml"

                    Else
                        ' Sales use the Vendas folder and the AD prefix, with the same
                        ' year-and-month folder taken from the filter date.
                        NomeArquivoSat = PathCFe & "\Vendas\" & Strings.Format(Year(dtDataInicialFiltro.Value), "0000") & Strings.Format(Month(dtDataInicialFiltro.Value), "00") & "\AD" & DataGridProcuraPed.SelectedRows(0).Cells("chave").Value & ".xml"
                    End If
                    If IO.File.Exists(NomeArquivoSat) = True Then
                        ws_ok = False
                        Rejeição = False
                        ' This uses the same request, wait and read cycle as the NFC-e branch,
                        ' with the command SAT.ImprimirExtratoVenda.
                        ws_função = "ImprimirExtratoVenda"

                        ' Apagar arquivo de retorno 
                        LimparLog.logEvento(PathSaiNfe)
                        ' Log Impresso 
                        Call MeuLog.log("SAT.ImprimirExtratoVenda(" & NomeArquivoSat & ")", PathEntNfe)
                        ' Esperar um segundo 
                        Contador = 0
                        While Dir(PathSaiNfe) = ""
                            Threading.Thread.Sleep(1000)
                            Contador = Contador + 1
                            If Contador > 100 Then Exit While
                        End While

                        ' Ler Retorno 
                        LerLog.log(ws_nota, PathSaiNfe)
                        If ws_ok = False Then
                            MsgBox(Xmotivo)
                        End If
                    Else
                        MsgBox("Arquivo SAT não localizado " & NomeArquivoSat, MsgBoxStyle.Critical)
                    End If
                    LimparLog.logEvento(PathSaiNfe)
                End If
            End If
            NúmeroDoPedido = 0
        End If

    End Sub

    ''' <summary>
    ''' Closing by any route clears the shared order number so other code does not pick up a stale
    ''' order.
    ''' </summary>
    Private Sub frmProcurarPedido_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        NúmeroDoPedido = 0
    End Sub


    Private Sub radioPedidos_CheckedChanged(sender As Object, e As EventArgs) Handles radioPedidos.CheckedChanged

    End Sub

    ''' <summary>
    ''' Switching to the product or summary view reruns the current filter at once.
    ''' </summary>
    Private Sub RadioProdutos_CheckedChanged(sender As Object, e As EventArgs) Handles RadioProdutos.CheckedChanged
        BotãoFiltrar.PerformClick()
    End Sub

    Private Sub RadioResumo_CheckedChanged(sender As Object, e As EventArgs) Handles RadioResumo.CheckedChanged
        BotãoFiltrar.PerformClick()
    End Sub


    Private Sub RadioComandasAberto_Click(sender As Object, e As EventArgs) Handles RadioComandasAberto.Click

    End Sub

    Private Sub DataGridProcuraPed_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DataGridProcuraPed.KeyPress

    End Sub


    Private Sub Label10_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub cmdSair_Click_1(sender As Object, e As EventArgs) Handles cmdSair.Click
        NúmeroDoPedido = 0
        Me.Close()
    End Sub

    ''' <summary>
    ''' Issues the fiscal document. The connection and the Pedidos option are checked before any
    ''' order is touched. With several rows selected it runs a batch, otherwise a single issue that
    ''' includes a CPF prompt.
    ''' </summary>
    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click

        Dim Row As DataGridViewRow

        If VerificaConexao.VerificaConexao_TcpSocket = False Then
            MsgBox("Atenção! O verificar conexão com internet.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' ws_erro is cleared so the check before the NFC-e dialog reacts only to a value set
        ' during this click.
        ws_erro = 0
        NFCe_Lote = False

        If radioPedidos.Checked = False Then
            MsgBox("Selecionar a opção pedidos.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        If DataGridProcuraPed.SelectedRows.Count = 0 Then
            MsgBox("Selecionar pedido.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' In a batch there is no CPF prompt. ws_cpf is blanked for each row, and each row without
        ' a key opens NFCe_Gerenciador modally with that row's order number.
        If DataGridProcuraPed.SelectedRows.Count > 1 Then
            NFCe_Lote = True


            Call MeuLog.log(String.Format(Now & " - " & "PDV - Emissão NFC-e em lote "), App_Path() & "LOGPDV.dat")

            For Each Row In DataGridProcuraPed.SelectedRows
                TipoEmissaoSAT = "Busca"
                WS_Opção = "ProcurarPedidos"
                ws_cpf = ""
                ' A null or empty key counts as missing, so only a row with a filled key is skipped.
                If Not IsDBNull(Row.Cells("chave").Value()) AndAlso Convert.ToString(Row.Cells("chave").Value()).Trim <> "" Then
                    ' quando Mudar o motivo para Autorizado o uso da NF-e
                    If Row.Cells("Motivo").Value = "Autorizado o uso da NF-e" Then
                        MsgBox("Atenção! Cupom Fiscal já emitido para o pedido: " & Row.Cells(0).Value, MsgBoxStyle.Information)
                    End If
                Else

                    NúmeroDoPedido = Row.Cells(0).Value

                    Call MeuLog.log(String.Format(Now & " - " & "PDV - Emissão NFC-e em lote, pedido: " & NúmeroDoPedido), App_Path() & "LOGPDV.dat")
                    NFCe_Gerenciador.ShowDialog()
                    Contador = Contador + 1
                End If
            Next Row

            ' After the batch, the shared order number is reset and the grid is refiltered so keys
            ' and reasons reflect the new state.
            MsgBox("Emissão de NFC-e em lote concluída. Foram processados " & Contador & " pedidos.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
            NúmeroDoPedido = 0
            BotãoFiltrar.PerformClick()
            Exit Sub
        End If

        ' A single order that already has a key and the "Autorizado o uso da NF-e" reason is not
        ' issued again.
        If DataGridProcuraPed.SelectedRows(0).Cells("chave").Value.ToString.Trim <> "" And DataGridProcuraPed.SelectedRows(0).Cells("Motivo").Value.ToString.Trim = "Autorizado o uso da NF-e" Then
            MsgBox("Atenção! Cupom Fiscal já emitido para este pedido.", MsgBoxStyle.Information)
            Exit Sub
        End If



        If DataGridProcuraPed.SelectedRows(0).Cells("valor").Value.ToString.Trim < 0 Then
            MsgBox("Valor não pode ser negativo.", MsgBoxStyle.Critical)
            Exit Sub
        End If


        TipoEmissaoSAT = "Busca"
        ws_cpf = ""
        ' The CPF dialog is cleared and shown modally before the order number is read, so ws_cpf
        ' can be filled before the issuing routines run.
        FrmCPF.TxtCPF.Text = ""
        FrmCPF.ShowDialog()
        NúmeroDoPedido = DataGridProcuraPed.SelectedRows(0).Cells(0).Value


        ' With NFC-e enabled, NFCe_Gerenciador handles the order unless ws_erro is "1". Otherwise
        ' the SAT ATIVO setting chooses ImprimirSATACBR, with WS_Opção set only for that call, or
        ' falls back to ImprimirSAT.
        If Fu_le_Meuini("PDV", "UtilizarNFCe", 3).ToUpper = "S" Then
            If ws_erro = "1" Then
                Exit Sub
            End If

            WS_Opção = "ProcurarPedidos"
            NFCe_Gerenciador.ShowDialog()
        Else
            If Trim(Fu_le_Meuini("SAT", "ATIVO", 10)) = "S" Then
                WS_Opção = "ProcurarPedidos"
                FrmRecebimento.ImprimirSATACBR(NúmeroDoPedido, ws_cpf)
                WS_Opção = ""
            Else
                FrmRecebimento.ImprimirSAT(NúmeroDoPedido, ws_cpf)
            End If
        End If

        ' The CPF box and the order number are cleared so the next issue starts empty.
        FrmCPF.TxtCPF.Text = ""
        Me.Focus()
        NúmeroDoPedido = 0

    End Sub

End Class
End Namespace
