' Handles the main point-of-sale form's events and settles an order against a customer's prepaid
' balance. Receber_Pedido_Saldo is the central path. It writes the order header, then makes three
' writes inside one OleDb transaction on conexaoCantina: it debits clientes.saldo, rewrites the
' newest creditos row and inserts a movimento record. If any of those steps fails, all three are
' rolled back. Only after a commit does it update limitecredito, record movement and stock through
' FrmRecebimento, print and clear the screen; the other handlers open forms, launch programs, ping
' the server or do nothing.
Imports System.IO

Namespace Pdv
Partial Public Class FrmPrincipal
    Inherits System.Windows.Forms.Form

    Dim Debitar As Decimal
    ''' <summary>
    ''' Holds the lançamento key of the client's newest creditos row. It is read just before the
    ''' update and spliced into that update's WHERE clause, so only that row changes.
    ''' </summary>
    Dim registro As Double
    Dim ValorPedido As Decimal

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    ''' <summary>
    ''' Depends on shared state being set before the call: ws_codcli identifies the client, Saldo is
    ''' the balance before this order, and TotalDoPedido and NúmeroDoPedido describe the order. The
    ''' new balance is always computed as Saldo - TotalDoPedido.
    ''' </summary>
    Private Sub Receber_Pedido_Saldo()
        Me.Cursor = Cursors.WaitCursor

        GravarHeaderDoPedido(NúmeroDoPedido)

        ' State 0 is ConnectionState.Closed, and BeginTransaction needs an open connection.
        If conexaoCantina.State = 0 Then conexaoCantina.Open()
        Dim trans As System.Data.OleDb.OleDbTransaction
        trans = conexaoCantina.BeginTransaction()


        Dim cmdTransaction2 As System.Data.OleDb.OleDbCommand
        ' This one command carries every write that must succeed or fail together: the clientes
        ' debit, the creditos update and the movimento insert.
        cmdTransaction2 = conexaoCantina.CreateCommand

        ' Assign transaction object for a pending local transaction
        cmdTransaction2.Transaction = trans

        ' Each failing step sets this flag instead of stopping, so later steps still run. The flag
        ' then decides between rollback and commit.
        Dim ErroDe_Transacao As Boolean = False
        Try


            ' FormatNumber uses the current culture. With '.' as the thousands separator and ','
            ' as the decimal separator, 1234.5 becomes "1.234,50", then "1234,50", then "1234.50",
            ' so the SQL literal gets a dot decimal.
            MySql = " update clientes set saldo='" & FormatNumber(Saldo - TotalDoPedido, 2).ToString.Replace(".", "").Replace(",", ".") & "' where a_rgm = ?"
            cmdTransaction2.CommandText = MySql
            cmdTransaction2.Parameters.Clear()
            cmdTransaction2.Parameters.AddWithValue("?", ws_codcli)
            cmdTransaction2.ExecuteNonQuery()

            MeuLog.log($"{Now} - PDV Limite de crédito {Saldo - TotalDoPedido} atualizado para o cliente: {ws_codcli}, pedido: {NúmeroDoPedido} {MySql}", App_Path() & "LOGPDV.dat")

        Catch ex As Exception
            MsgBox(Err.Description, vbCritical, "Erro")
            ErroDe_Transacao = True
            MeuLog.log($"{Now} - PDV Erro ao atualizar limite de crédito {ws_codcli}, pedido: {NúmeroDoPedido} {Err.Description}", App_Path() & "LOGPDV.dat")
        End Try




        ' creditos tela conexao.
        Try
            MySql = " select * from creditos  " & _
    " where a_rgm = ?  " & _
   " order by lançamento desc"

            ' The read uses its own connection, outside the transaction. CloseConnection closes
            ' that connection when MyDR.Close runs.
            Dim conexaoLeitura As New System.Data.OleDb.OleDbConnection(ConnectionStringSaldo)
            cmd = New System.Data.OleDb.OleDbCommand(MySql, conexaoLeitura)
            cmd.Parameters.AddWithValue("?", ws_codcli)
            If conexaoLeitura.State = 0 Then conexaoLeitura.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            If MyDR.HasRows Then
                ' Because of the descending order, only the first row, which is the latest
                ' lançamento, is read and updated.
                If MyDR.Read Then
                    registro = MyDR!lançamento
                    Try
                        If conexaoCantina.State = 0 Then conexaoCantina.Open()
                        ' CStr adds no thousands separators, so only the comma is swapped: 80.5
                        ' gives "80,5", then "80.5". saldoanterior stores the row's previous
                        ' saldo, normalised the same way as the clientes update.
                        MySql = " update creditos set saldo = '" & CStr(Saldo - TotalDoPedido).Replace(",", ".") & "'," _
                            & "datamov='" & Today & " " & TimeOfDay & "',saldoanterior='" & MyDR!saldo.ToString.Replace(".", "").Replace(",", ".") & "' where a_rgm = ? and lançamento =" & registro

                        cmdTransaction2.CommandText = MySql
                        cmdTransaction2.Parameters.Clear()
                        cmdTransaction2.Parameters.AddWithValue("?", ws_codcli)
                        cmdTransaction2.ExecuteNonQuery()
                        ValorPedido -= Debitar
                        MeuLog.log($"{Now} - PDV crédito atualizado, registro: {registro} Saldo={MyDR!saldo} valor deduzido: {TotalDoPedido} atualizado para o cliente: {ws_codcli}, pedido: {NúmeroDoPedido} {MySql}", App_Path() & "LOGPDV.dat")

                    Catch ex As Exception
                        MsgBox("Erro ao atualizar saldo do aluno. " & Err.Description, vbCritical, "Erro")
                        ErroDe_Transacao = True
                        MeuLog.log($"{Now} - PDV Erro ao atualizar limite de crédito {ws_codcli}, pedido: {NúmeroDoPedido} {Err.Description}", App_Path() & "LOGPDV.dat")
                    End Try
                End If
            Else
                ' A client with no creditos rows counts as a failure, so the clientes debit is
                ' rolled back too.
                MsgBox("Atenção! Saldo do aluno não atualizado, verificar.", vbCritical, "Erro")
                ErroDe_Transacao = True
                MeuLog.log($"{Now} - PDV Erro ao atualizar limite de crédito {ws_codcli}, pedido: {NúmeroDoPedido} {Err.Description}", App_Path() & "LOGPDV.dat")
            End If
            MyDR.Close()
        Catch ex As Exception
            MsgBox("Atenção, Erro ao conectar banco de dados Cantina no servidor, Saldo não verificado. " & Err.Description, MsgBoxStyle.Critical)
            ' This catch sets ErroDe_Transacao, so the debit in clientes is rolled back as well.
            ' Saldo becomes 0.
            ErroDe_Transacao = True
            Saldo = 0
        End Try

        Try '-- Cond1: Verifica se a conexão foi aberta, se não abre!
            If Conexao.State = 0 Then Conexao.Open()
            ' Records the movement as a signed entry. With Saldo 100 and TotalDoPedido 12.5, it
            ' stores saldo_anterior '100.00', lancamento '-12.50' and saldo_atual '87.50'.
            MySql = " insert into movimento (a_rgm,data,saldo_anterior,lancamento,saldo_atual) values(?,'" & Today & " " & TimeOfDay & "','"

            MySql &= FormatNumber(Saldo, 2).Replace(".", "").ToString.Replace(",", ".") & "','" & "-" & FormatNumber(TotalDoPedido, 2).Replace(".", "").ToString.Replace(",", ".") & "','"

            MySql &= FormatNumber(Saldo - TotalDoPedido, 2).Replace(".", "").ToString.Replace(",", ".") & "')"

            ' Runs through the transaction command, so the insert commits or rolls back with the
            ' two balance updates.
            cmdTransaction2.CommandText = MySql
            cmdTransaction2.Parameters.Clear()
            cmdTransaction2.Parameters.AddWithValue("?", ws_codcli)
            cmdTransaction2.ExecuteNonQuery()
            MeuLog.log($"{Now} - PDV Limite de crédito {CStr(Saldo - TotalDoPedido)} atualizado para o cliente: {ws_codcli}, pedido: {NúmeroDoPedido} {MySql}", App_Path() & "LOGPDV.dat")

        Catch ex As Exception
            MsgBox(Err.Description, vbCritical, "Erro")
            ErroDe_Transacao = True
            MeuLog.log($"{Now} - PDV Erro ao atualizar limite de crédito {ws_codcli}, pedido: {NúmeroDoPedido} {Err.Description}", App_Path() & "LOGPDV.dat")
        End Try

        ' Rollback undoes every write made through cmdTransaction2. Exiting here skips stock,
        ' printing and clearing, so the order stays on screen and the operator can retry.
        If ErroDe_Transacao Then
            trans.Rollback()
            MeuLog.log($"{Now} - PDV Erro de Transacao ao atualizar saldo para o cliente {ws_codcli}, pedido: {NúmeroDoPedido}", App_Path() & "LOGPDV.dat")
            Me.Cursor = Cursors.Default
            Exit Sub
        Else
            trans.Commit()
        End If

        If ErroDe_Transacao = False Then
            ' Runs only after a commit. This update is outside the transaction: if it fails, the
            ' failure is only shown and logged, the committed debit stands, and movement and stock
            ' are still recorded below.
            Try '-- Cond1: Verifica se a conexão foi aberta, se não abre!
                If Conexao.State = 0 Then Conexao.Open()
                MySql = " update clientes set limitecredito='" & CStr(FormatNumber(Saldo - TotalDoPedido, 2).Replace(".", "").ToString.Replace(",", ".")) & "' where codigocliente = ?"
                cmd = New System.Data.OleDb.OleDbCommand(MySql, Conexao) : cmd.CommandText = MySql
                cmd.Parameters.AddWithValue("?", ws_codcli)
                cmd.ExecuteNonQuery()
                MeuLog.log($"{Now} - PDV Limite de crédito {CStr(Saldo - TotalDoPedido)} atualizado para o cliente: {ws_codcli}, pedido: {NúmeroDoPedido} {MySql}", App_Path() & "LOGPDV.dat")

            Catch erro As Exception
                MsgBox(Err.Description, vbCritical, "Erro")
                MeuLog.log($"{Now} - PDV Erro ao atualizar limite de crédito {ws_codcli}, pedido: {NúmeroDoPedido} {Err.Description}", App_Path() & "LOGPDV.dat")
            End Try
            FrmRecebimento.GravandoMovimentoOnLine()
            FrmRecebimento.BaixarEstoque(NúmeroDoPedido)
        End If
        Me.Cursor = Cursors.Default

        'Imprimir primeira via
        If Fu_le_Meuini("pedido", "imprimir", 3).Trim.ToUpper = "S" Then

            ' When PerguntarImprimir is "S", printing waits for the operator's Yes; otherwise it
            ' prints at once.
            If Fu_le_Meuini("pedido", "PerguntarImprimir", 3).Trim.ToUpper <> "S" OrElse MsgBox("Confirma impressão do pedido?", vbQuestion + vbYesNo) = vbYes Then
                Dim imp As New cImpressao_Cupom_Nao_Fiscal
                imp.ImprimirSegundaVia()
            End If
        End If

        'Imprimir segunda via
        If Fu_le_Meuini("PDV", "imprimirSegundaVia", 3).Trim.ToUpper = "S" Then

            ' The second copy follows the same PerguntarImprimir rule, so with that key set to "S"
            ' the operator is asked once for each copy.
            If Fu_le_Meuini("pedido", "PerguntarImprimir", 3).Trim.ToUpper <> "S" OrElse MsgBox("Confirma impressão do pedido?", vbQuestion + vbYesNo) = vbYes Then
                Dim imp As New cImpressao_Cupom_Nao_Fiscal
                imp.ImprimirSegundaVia()

            End If
        End If

        'excluir e limpar 
        FrmCodCliente.txtCodCli.Text = ""
        Label10.Text = ""
        NúmeroDoPedido = 0
        ListaDeComandas.Clear()
        PedidosEmComandas.Clear()
        LimparTelaPrincipal()
        LimparTelaItens()
    End Sub

    Private Sub TxtCódigoProduto_HideSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtCódigoProduto.HideSelectionChanged
    End Sub

    Private Sub TxtCódigoProduto_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtCódigoProduto.MouseLeave
    End Sub

    Private Sub Label11_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Label11.KeyDown

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so nothing shown wires it up; clicks on Label7 go to Label7_Click_1.
    ''' </summary>
    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub Label6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label6.Click
        ' Dir returns an empty string when the file is missing, which avoids calling Shell on a
        ' path that does not exist.
        If Dir(App_Path() & "\vendedores.ex") = "" Then
            MsgBox("Verificar Arquivo vendedores.ex.", vbCritical)
            Exit Sub
        Else
            Shell(App_Path() & "\vendedores.ex", AppWinStyle.NormalFocus)
        End If

    End Sub

    Private Sub TxtCódigoProduto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtCódigoProduto.KeyPress

    End Sub

    Private Sub Label12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label12.Click
        ' Only terminals configured as "CAIXA" can open the cash-withdrawal form.
        If TipoTerminal = "CAIXA" Then FrmSangria.ShowDialog()
    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub FrmPrincipal_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub

    Private Sub FrmPrincipal_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

    End Sub

    Private Sub FrmPrincipal_InputLanguageChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.InputLanguageChangedEventArgs)

    End Sub

    Private Sub Label14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label14.Click
        FrmEstoque.Show()
    End Sub

    Private Sub Label15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label15.Click
        FrmCodCliente.ShowDialog()
    End Sub

    Private Sub Label16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label16.Click
        ' The option is set before the check because VerificarAberturaCaixa and the dialog may
        ' read it. If the register is not open, it stays "Fechamento", since only the open path
        ' resets it to "".
        WS_Opção = "Fechamento"
        Caixa.VerificarAberturaCaixa()
        If CaixaAberto = True Then
            FrmAberturaDeCaixa.Text = "Fechamento"
            FrmAberturaDeCaixa.ShowDialog()
            WS_Opção = ""
        End If
    End Sub

    Private Sub Label7_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.Click
        FrmSenhaINI.ShowDialog()
    End Sub

    Private Sub Label13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label13.Click
        If TipoTerminal = "CAIXA" Then Lançamentos.ShowDialog()
    End Sub

    Private Sub Label11_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Label11.KeyPress

    End Sub

    Private Sub TxtTotalPedido_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtTotalPedido.TextChanged

    End Sub

    Private Sub lblOFFLIne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOFFLIne.Click
        TransferirMovimentoOff.Show()
    End Sub

    Private Sub Label10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label10.Click

    End Sub

    Private Sub ComplementoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComplementoToolStripMenuItem.Click
        VerificarComplemento()
    End Sub

    Private Sub VerificarComplemento()
        ' Without this guard, SelectedRows.Item(0) would throw when no row is selected.
        If DataGridViewItens.SelectedRows.Count = 0 Then
            MsgBox("Favor Selecionar item.", vbCritical)
            Exit Sub
        End If

        ' An existing complement is preloaded for editing; otherwise the text box keeps whatever
        ' text it already holds.
        If Not DataGridViewItens.SelectedRows.Item(0).Cells("complemento").Value.ToString = "" Then
            FrmObsItem.txtObsItem.Text = DataGridViewItens.SelectedRows.Item(0).Cells("complemento").Value
        End If

        FrmObsItem.ShowDialog()
    End Sub

    Private Sub DataGridViewItens_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewItens.CellContentClick

    End Sub

    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening

    End Sub

    Private Sub Label17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label17.Click
        ' The executable is looked up in the application folder and launched only if it exists
        ' there.
        If File.Exists(App_Path() & "\AnyDesk.exe") Then
            Shell(App_Path() & "\AnyDesk.exe", AppWinStyle.NormalFocus)
        Else
            MsgBox("Arquivo não encontrado.", vbInformation)
        End If
    End Sub

    Public Sub VerificarVelocidade()
        ' A fixed reference table shown under the measured latency so the operator can judge the
        ' value.
        Dim classificacao As String = "Latência média" & vbTab & "/ Situação" & vbCrLf
        classificacao &= "-------------------------------------" & vbCrLf
        classificacao &= "até 20  ms" & vbTab & "= Excelente" & vbCrLf
        classificacao &= "20–50   ms = Muito bom" & vbCrLf
        classificacao &= "50–100  ms" & vbTab & "= Aceitável" & vbCrLf
        classificacao &= "100–150 ms" & vbTab & "= Pode causar lentidão" & vbCrLf
        classificacao &= "> 150   ms" & vbTab & "= Ruim para SQL em tempo real" & vbCrLf

        ' The host comes from the HostPing key in the Conexao section. MedirPing returns -1 for
        ' any failure, so -1 is treated as "unreachable".
        Dim ping As Long = MedirPing(Fu_le_Meuini("Conexao", "HostPing", 100).Trim) ' IP ou domínio do servidor
        If ping = -1 Then
            MsgBox("Servidor inacessível, verificar internet")
            Exit Sub
        End If

        MsgBox($"Latência atual: {ping} ms" & vbCrLf & vbCrLf & classificacao, MsgBoxStyle.Information, "Velocidade de conexão ao Servidor")
    End Sub

    Private Sub LblServidor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LblServidor.Click
        VerificarVelocidade()
    End Sub


    ''' <summary>
    ''' Waits up to 3000 ms for a reply. Any status other than Success returns -1, and so does a
    ''' host name that does not resolve (Ping.Send throws PingException, under Mono SocketException).
    ''' </summary>
    Public Function MedirPing(host As String) As Long
        Dim ping As New Net.NetworkInformation.Ping
        Dim resposta As Net.NetworkInformation.PingReply
        Try
            resposta = ping.Send(host, 3000)
        Catch ex As Exception When TypeOf ex Is Net.NetworkInformation.PingException OrElse TypeOf ex Is Net.Sockets.SocketException
            Return -1
        End Try
        If resposta.Status = Net.NetworkInformation.IPStatus.Success Then
            ' RoundtripTime is in milliseconds, which matches the table in VerificarVelocidade.
            Return resposta.RoundtripTime
        Else
            Return -1
        End If
    End Function

    Private Sub DataGridViewItens_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridViewItens.KeyDown
        ' Enter on the items grid opens the same complement editor as the context-menu item.
        If e.KeyCode = Keys.Enter Then
            VerificarComplemento()
        End If
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Finally makes sure the base form is disposed even if disposing the components
            ' throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub


End Class
End Namespace
