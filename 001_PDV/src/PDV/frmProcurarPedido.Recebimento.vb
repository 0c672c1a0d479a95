' Drives the order-search window of the point of sale. It shows a grid of orders, or of
' per-product totals, over a date range, and its keyboard shortcuts receive payment, delete, total
' the fiscal sales and send fiscal commands. Each fiscal command is a file exchange: the response
' file at PathSaiNfe is cleared, a command line is written to PathEntNfe, the UI thread polls
' until the response appears, then LerLog reads it and ws_ok and Xmotivo decide the outcome.
' Queries are built as text for SQL Server or for the other OleDb database, as TipoBcoDados
' selects.
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.IO

Imports System.Net.Mail
Imports System.Text.RegularExpressions
Namespace Pdv
Partial Public Class frmProcurarPedido
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Delete acts by grid mode: order mode deletes an order, and summary mode deletes the cash
    ''' entry and returns at once, so no later key check runs. The other keys are tested one after
    ''' another, so a press triggers only its own action.
    ''' </summary>
    Private Sub frmProcurarPedido_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If radioPedidos.Checked = True Then
            If e.KeyCode = Keys.Delete Then
                DeletarPedido()
            End If
        End If

        If e.KeyCode = Keys.Delete Then
            If RadioResumo.Checked = True Then
                DeletarCaixa()
                Exit Sub
            End If
        End If

        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
        If e.KeyCode = Keys.F2 Then
            ExtrairLogSAT()
        End If

        If e.KeyCode = Keys.F3 Then
            GerarPdfSat()
        End If

        If e.KeyCode = Keys.F4 Then
            ReceberPedido()
        End If

        If e.KeyCode = Keys.F6 Then
            FrmSangria.ShowDialog()
        End If

        If e.KeyCode = Keys.F7 Then
            VerificarTotalVendido()
        End If
        If e.KeyCode = Keys.F9 Then
            ReceberRetira()
        End If
        If e.KeyCode = Keys.F10 Then
            ' F10 asks for confirmation, then sends the complementary CF-e command, which is built
            ' from sat-complementar.ini in the application folder.
            If MsgBox("Confirma emissão de SAT Complementar ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                Exit Sub
            End If
            ' ws_ok is reset before the command, so a success left over from an earlier command
            ' cannot be taken for this one's.
            ws_ok = False
            Rejeição = False
            ws_função = "CriarEnviarCFe"
            LimparLog.logEvento(PathSaiNfe)
            MeuLog.log("SAT.CriarEnviarCFe(" + CaixaModulo.App_Path() + "\SAT\sat-complementar.ini)", PathEntNfe)
            ' This waits for the response file to appear on the UI thread, checking every 3
            ' seconds, 100 times at most. The form does not respond meanwhile.
            Contador = 0
            Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
                Threading.Thread.Sleep(3000)
                Contador = Contador + 1
                If Contador > 100 Then Exit Do
            Loop
            ' The response is read even after the wait gives up, and ws_ok then decides the
            ' outcome.
            LerLog.log(ws_nota, PathSaiNfe)
            If ws_ok = False Then
                MsgBox(Xmotivo, MsgBoxStyle.Critical)
                Exit Sub
            End If
            ' The exchange is cleared again after success, so the next command starts with no
            ' response file.
            LimparLog.logEvento(PathSaiNfe)
            MsgBox("SAT Complementar emitido com sucesso.", MsgBoxStyle.Information)
        End If
        If e.KeyCode = Keys.F11 Then

            ' F11 opens the receipts summary without a dialog, so this window stays usable, unlike
            ' F6's modal form.
            ResumoRecebimentos.Show()
        End If
    End Sub

    ''' <summary>
    ''' Receives payment for a grouped pickup order through FrmRecebimento, after the same selection
    ''' and already-received checks as ReceberPedido.
    ''' </summary>
    Private Sub ReceberRetira()
        If DataGridProcuraPed.SelectedRows.Count = 0 Then
            MsgBox("Selecionar pedido.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' Only orders whose Obs contains "Agrupa Retira" pass here, and ReceberPedido rejects
        ' exactly those, so each order has a single receiving path.
        If DataGridProcuraPed.SelectedRows(0).Cells("Obs").Value.ToString.Contains("Agrupa Retira") = False Then
            MsgBox("Pedido não é Agrupamento de retira.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        WS_Opção = "ReceberRetira"
        ' F7's document names this order's consumer only, as "Emitir SAT" does, not an earlier note's CPF.
        ws_cpf = ""
        NúmeroDoPedido = DataGridProcuraPed.SelectedRows(0).Cells("pedido").Value
        ' The order's date is kept in ws_DataRetira for the payment form.
        ws_DataRetira = DataGridProcuraPed.SelectedRows(0).Cells("data").Value
        ' A cash-register entry under this order number means it was already received; Nothing
        ' means none exists.
        ListaCaixa = OCaixa.ConsultarcaixaPorDocumento(NúmeroDoPedido)
        If ListaCaixa IsNot Nothing Then
            MsgBox("Pedido já recebido.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Cash and total both start at the order value, so the default receipt is the full amount
        ' in cash.
        FrmRecebimento.Button1.Enabled = True
        FrmRecebimento.TxtDinheiro.Text = DataGridProcuraPed.SelectedRows(0).Cells("valor").Value
        FrmRecebimento.TxtTotal.Text = DataGridProcuraPed.SelectedRows(0).Cells("valor").Value
        FrmRecebimento.ShowDialog()
    End Sub

    ''' <summary>
    ''' Sums the value and ICMS of the recorded CF-e between the filter's two dates, both ends
    ''' included, using #MM/dd/yyyy# literals.
    ''' </summary>
    Private Sub VerificarTotalVendido()

        Try
            MySql = " select sum(valor) as Vendas,sum(vicms) as ValorIcms from pedidossat where data >= #" + Format(dtDataInicialFiltro.Value, "MM/dd/yyyy") + "# And data <= #" + Format(dtDataFinalFiltro.Value, "MM/dd/yyyy") + "#"
            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)

            If ConexaoSAT.State = ConnectionState.Closed Then
                ConexaoSAT.Open()
            End If
            cmd = New OleDbCommand(MySql, ConexaoSAT)

            ' CloseConnection closes ConexaoSAT when the reader is closed.
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            ' The SUMs always return one row, NULL when the period has no CF-e.
            If MyDR.HasRows = True Then
                If MyDR.Read = True Then
                    ' A NULL sum becomes 0 before FormatNumber, so an empty period shows 0 with
                    ' two decimals for both figures.
                    MsgBox("Vendas do período R$ " + FormatNumber(If(IsDBNull(MyDR("vendas")), 0, MyDR("vendas")), 2) + " Valor ICMS R$ " + FormatNumber(If(IsDBNull(MyDR("valoricms")), 0, MyDR("valoricms")), 2), MsgBoxStyle.Information, "Catálogo de Produtos")
                Else
                    MsgBox("Vendas do período R$ 0,00 Valor ICMS R$ 0,00", MsgBoxStyle.Information, "Catálogo de Produtos")

                End If
            Else
                MsgBox("Vendas do período R$ 0,00 Valor ICMS R$ 0,00", MsgBoxStyle.Information, "Catálogo de Produtos")
            End If

        Catch ex As Exception
            ' The message uses Err.Description, which holds the caught exception's text.
            MsgBox("Erro na leitura dos registros SAT(ICMS) " + [Err].Description, MsgBoxStyle.Information, "Catálogo de Produtos")
        End Try
    End Sub

    ''' <summary>
    ''' Receives a normal order through FrmTelaReceber, with the purchase value and the received
    ''' value both preset to the order value.
    ''' </summary>
    Private Sub ReceberPedido()
        If DataGridProcuraPed.SelectedRows.Count = 0 Then
            MsgBox("Selecionar pedido.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If DataGridProcuraPed.SelectedRows(0).Cells("Obs").Value.ToString.Contains("Agrupa Retira") = True Then
            MsgBox("Pedido é Agrupamento de retira, utilizar F9.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        WS_Opção = "Receber"
        NúmeroDoPedido = DataGridProcuraPed.SelectedRows(0).Cells("pedido").Value
        ListaCaixa = OCaixa.ConsultarcaixaPorDocumento(NúmeroDoPedido)
        If ListaCaixa IsNot Nothing Then
            MsgBox("Pedido já recebido.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        FrmTelaReceber.txtValorCompra.Text = DataGridProcuraPed.SelectedRows(0).Cells("valor").Value
        FrmTelaReceber.txtValorRecebto.Text = DataGridProcuraPed.SelectedRows(0).Cells("valor").Value
        FrmTelaReceber.ShowDialog()
    End Sub

    Private Sub GerarPdfSat()


        ' A summary has a line per product (Qtde), not per order.
        If DataGridProcuraPed.SelectedRows.Count = 0 OrElse DataGridProcuraPed.Columns("Qtde") IsNot Nothing Then
            MsgBox("Selecionar pedido.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Cells(0) is the first selected column, which in order mode is Pedido.
        NúmeroDoPedido = DataGridProcuraPed.SelectedRows(0).Cells(0).Value
        Me.ListadePedidos = Opedidos.ConsultarPedido(NúmeroDoPedido)

        If ListadePedidos Is Nothing Then
            MsgBox("Pedido não encontrado.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' The key forms the XML file name below, so a blank key cannot locate a file.
        If ListadePedidos(0).Chave.Trim = "" Then
            MsgBox("Pedido não possui chave.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' The folder is named yyyyMM from the order's date, the month its CF-e was issued in.
        NomeArquivoSat = PathCFe + "\" + "Vendas\" + Format(Year(ListadePedidos(0).data), "0000") + Format(Month(ListadePedidos(0).data), "00") + "\" + "AD" + ListadePedidos(0).Chave + ".xml"

        If File.Exists(PdvModulo.NomeArquivoSat) Then
            Cursor = Cursors.WaitCursor
            ws_ok = False
            Rejeição = False
            ws_função = "GerarPDFSAT"
            LimparLog.logEvento(PathSaiNfe)
            ' The command asks for the PDF of the sale extract built from that XML.
            MeuLog.log("SAT.GerarPDFExtratoVenda(" + PdvModulo.NomeArquivoSat + ")", PathEntNfe)
            ' This is the same file handshake as the other fiscal commands: clear the response,
            ' write the command, then poll every second, 100 times at most, for the response file.
            Contador = 0
            Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
                Threading.Thread.Sleep(1000)
                Contador = Contador + 1
                If Contador > 100 Then Exit Do
            Loop
            LerLog.log(ws_nota, PathSaiNfe)
            If ws_ok = False Then
                MsgBox(Xmotivo)
            Else
                MsgBox("Arquivo gerado em: " + PdvModulo.NomeArquivoSat, MsgBoxStyle.Information)
                If File.Exists(PdvModulo.NomeArquivoSat) Then

                End If
            End If
        Else
            MsgBox("Arquivo SAT não localizado: " + NomeArquivoSat, MsgBoxStyle.Critical)
        End If
        ' The exchange is cleared on every path past the order checks, including a missing XML
        ' file.
        LimparLog.logEvento(PathSaiNfe)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Either queries the ECF status or extracts the SAT logs, depending on the setting read from
    ''' the ini file.
    ''' </summary>
    Private Sub ExtrairLogSAT()

        ' With "S" the status command is sent instead, and its Xmotivo is shown whatever ws_ok
        ' holds.
        If CaixaModulo.Fu_le_Meuini("pdv", "ImprimirECFACBR", 3).Trim.ToUpper = "S" Then
            ws_ok = False
            Rejeição = False
            ws_função = "Status"
            LimparLog.logEvento(PathSaiNfe)
            MeuLog.log("ECF.Estado", PathEntNfe)
            ' Contador passes 100 after the 101st one-second sleep, so the wait ends after about
            ' 101 seconds even with no response.
            Contador = 0
            Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
                Threading.Thread.Sleep(1000)
                Contador = Contador + 1
                If Contador > 100 Then Exit Do
            Loop
            LerLog.log(ws_nota, PathSaiNfe)
            MsgBox(Xmotivo, MsgBoxStyle.Information)
            Exit Sub
        End If

        ws_ok = False
        Rejeição = False
        ws_função = "ExtrairLog"
        LimparLog.logEvento(PathSaiNfe)
        ' The SAT writes its logs to LogACBR.txt in the application folder.
        MeuLog.log("SAT.ExtrairLogs(" + CaixaModulo.App_Path() + "\" + "LogACBR.txt)", PathEntNfe)
        Contador = 0
        Do While Dir(PathSaiNfe, FileAttribute.Normal) = ""
            Threading.Thread.Sleep(1000)
            Contador = Contador + 1
            If Contador > 100 Then Exit Do
        Loop
        LerLog.log(ws_nota, PathSaiNfe)
        If ws_ok = False Then
            MsgBox(Xmotivo)
        Else
            ' Process.Start opens the text file with the program the system associates with it.
            System.Diagnostics.Process.Start(CaixaModulo.App_Path() + "\" + "LogACBR.txt")
        End If
    End Sub

    ''' <summary>
    ''' Opens the connection, fills the filter combos, binds the status list and loads the first
    ''' grid of orders.
    ''' </summary>
    Private Sub ProcurarPedido_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        conexao = New OleDbConnection(ConnectionString)
        Conexao.Open()

        cboxFiltroClass.Items.Add("")
        cboxFiltroClass.Items.Add("Pedido")
        cboxFiltroClass.Items.Add("Nome Cliente")
        cboxFiltroClass.Items.Add("Código Cliente")
        cboxFiltroClass.Items.Add("Vendedor")
        cboxFiltroClass.Items.Add("Dinheiro")
        cboxFiltroClass.Items.Add("Cartão Débito")
        cboxFiltroClass.Items.Add("Cartão Crédito")
        cboxFiltroClass.Items.Add("Outros")

        ' "Data" is not one of the items, but it is the text chamaDataGridViewPedidos tests before
        ' it checks the date range, so the form starts filtering by date.
        cboxFiltroClass.Text = "Data"
        ComboFiltro.Items.Add("500")
        ComboFiltro.Items.Add("1000")
        ComboFiltro.Items.Add("3000")
        ComboFiltro.Items.Add("5000")
        ComboFiltro.Text = "500"
        Sql = "Select codigo,Status from StatusPedido order by Status asc"
        Try
            cmd = New OleDbCommand(Sql, conexao)
            Dim tabela As New OleDbDataAdapter(Sql, conexao)
            Dim dt As New DataTable
            tabela.Fill(dt)
            ' Clearing DataSource first lets the table rebind, and SelectedIndex -1 leaves no
            ' status selected.
            ComboStatus.DataSource = Nothing
            ComboStatus.DataSource = dt
            ComboStatus.DisplayMember = "Status"
            ComboStatus.ValueMember = "codigo"
            ComboStatus.SelectedIndex() = -1
        Catch ex As Exception
            MsgBox("Erro na Busca de Status(Combo). " + [Err].Description, MsgBoxStyle.Critical, "ERRO")
        End Try

        lblFiltro.Text = ""
        radioPedidos.Checked = True
        chamaDataGridViewPedidos()

    End Sub

    ''' <summary>
    ''' Paints the whole form with a vertical gradient, from GhostWhite at the top to CadetBlue at
    ''' the bottom.
    ''' </summary>
    Private Sub frmProcurarPedido_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Dim rec As New Rectangle(0, 0, Me.Width, Me.Height)
        Dim brush As Brush = New LinearGradientBrush(rec,
                                                     Color.GhostWhite,
                                                     Color.CadetBlue,
                                                     LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(brush, rec)
    End Sub
    ''' <summary>
    ''' Builds the query for the current mode and database, then loads it into the grid through
    ''' CarregaDataGridviewPedido.
    ''' </summary>
    Public Sub chamaDataGridViewPedidos()
        ' This method closes the connection at its end, so every later call opens a new one here.
        If Conexao.State = ConnectionState.Closed Then
            Conexao = New OleDbConnection(ConnectionString)
            Conexao.Open()
        End If

        If cboxFiltroClass.Text = "Data" Then

            ' Initial date after final date shows a message and returns before the cursor changes
            ' or any query runs.
            If CDate(dtDataInicialFiltro.Text) > CDate(dtDataFinalFiltro.Text) Then
                MsgBox("Data Inicial Maior que a Final", MsgBoxStyle.Information, "Garmevio")
                Exit Sub
            End If
        End If

        Cursor = Cursors.WaitCursor

        ' ChamaFiltro runs before the queries are built; the summary queries append
        ' ClassifiPedido.
        ChamaFiltro()
        ' FiltroCliente joins each order to its client by code.
        FiltroCliente = " and clientes.Codigocliente = pedidos.cliente "
        If TipoBcoDados = "SQL" Then
            If RadioResumo.Checked = True Then
                ' Summary mode totals item rows (lançamento > 0) by product as quantity and
                ' sum(valor*qte), while order mode lists header rows (lançamento = 0).
                Sql = "  select sum(qte) as Qtde,format(sum(valor*qte),'0.00') as Valor,produto,descrição  from pedidos "
                Sql = Sql & " where   Pedidos.data >='" & PdvModulo.ConverteDataSQL(dtDataInicialFiltro.Text) & "' and Pedidos.data <= '" & PdvModulo.ConverteDataSQL(dtDataFinalFiltro.Text) & "' "
                Sql = Sql + " and lançamento >0 " + ClassifiPedido + "  group by produto,descrição "
            Else
                Sql = "SELECT  pedidos.número As Pedido, clientes.razaosocial As Cliente, pedidos.cliente As Código, "
                ' Style 103 turns the date into dd/mm/yyyy text.
                Sql = Sql + " format(pedidos.valor,'#####0.00') As [Valor], convert(char,pedidos.data,103)as Data ,SeuPedido as [Pedido Cliente], TipoPedido,NumNota as Cupom,Obs,Comanda,Chave,NumNota as Nota,FaturaEmissão as Emissão,Motivo  "
                Sql = Sql + " FROM Pedidos, clientes "
                Sql = Sql + " where   "
                Sql = Sql & "    pedidos.lançamento = 0 " & FiltroCliente & "    and  Pedidos.data >='" & PdvModulo.ConverteDataSQL(dtDataInicialFiltro.Text) & "' and Pedidos.data <= '" & PdvModulo.ConverteDataSQL(dtDataFinalFiltro.Text) & "'  "
                ' For a company whose name contains "CANTINA", only Consumidor orders or grouped
                ' pickups are listed.
                If FrmPrincipal.Empresas.m.ToUpper.Contains("CANTINA") Then
                    Sql = Sql + " And  (razaosocial ='Consumidor' or obs like '%Agrupa Retira%') "
                End If
                Sql = Sql + " order by número desc "
            End If

        Else
            If RadioResumo.Checked = True Then
                Sql = "  select sum(qte) as Qtde,format(sum(valor*qte),'0.00') as Valor,produto,descrição  from pedidos "
                ' This database takes dates as #MM/dd/yyyy# literals, so the filter's dates are
                ' reformatted.
                Sql = Sql + " where   Pedidos.data >=#" + Format(CDate(dtDataInicialFiltro.Text), "MM/dd/yyyy") + "# and Pedidos.data <= #" + Format(CDate(dtDataFinalFiltro.Text), "MM/dd/yyyy") + "# "
                Sql = Sql + " and lançamento >0 " + ClassifiPedido + "  group by produto,descrição "
            Else
                Sql = "SELECT  pedidos.número As Pedido, clientes.razaosocial As Cliente, pedidos.cliente As Código, "
                ' Nota and Cupom both come from NumNota, so their swapped order between branches
                ' only moves columns.
                Sql = Sql + " format(pedidos.valor,'###,##0.00') As [Valor], pedidos.data As [Data] ,SeuPedido as [Pedido Cliente], TipoPedido,NumNota as Nota,Obs,Comanda,Chave,NumNota as Cupom,FaturaEmissão as Emissão,Motivo  "
                Sql = Sql + " FROM Pedidos, clientes "
                Sql = Sql + " where   "
                Sql = Sql + "    pedidos.lançamento = 0 " + FiltroCliente + "    and  Pedidos.data >=#" + Format(CDate(dtDataInicialFiltro.Text), "MM/dd/yyyy") + "# and Pedidos.data <= #" + Format(CDate(dtDataFinalFiltro.Text), "MM/dd/yyyy") + "#   "
                Sql = Sql + " order by número desc "
            End If
        End If

        CarregaDataGridviewPedido()

        Cursor = Cursors.Default

        ' The connection is closed after the grid has loaded.
        If Conexao.State = ConnectionState.Open Then
            Conexao.Close()
        End If
    End Sub
End Class
End Namespace
