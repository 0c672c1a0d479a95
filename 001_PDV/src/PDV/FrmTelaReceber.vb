Imports System.Data.OleDb

Namespace Pdv
''' <summary>
''' Payment of one order (NúmeroDoPedido): each confirmed amount becomes a caixa row. While the
''' amounts do not cover the total the screen stays open for the next payment; change is given
''' only in cash. Opened by FrmPrincipal when a sale ends and by frmProcurarPedido (F4, with
''' WS_Opção = "Receber") for an order already written.
''' </summary>
Public Class FrmTelaReceber
    Private Restante As Decimal
    Private Pagamentos As Integer

    Private Sub FrmTelaReceber_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        ' The default instance is shown again for every sale, so each showing starts afresh from
        ' the values the caller put in the boxes.
        If Not Visible Then Exit Sub
        ' What an earlier showing already wrote for this order is not asked again.
        Restante = CDec(txtValorCompra.Text) - JaRecebido()
        If Restante < CDec(txtValorCompra.Text) Then txtValorRecebto.Text = FormatNumber(Restante, 2)
        Pagamentos = 0
        txtTroco.Text = "0,00"
        lblRestante.Text = FormatNumber(Restante, 2)
        If ComboTipoRecebto.SelectedIndex = -1 Then ComboTipoRecebto.SelectedIndex = 0
        txtValorRecebto.Select()
    End Sub

    Private Function JaRecebido() As Decimal
        Dim Soma As Decimal = 0
        Try
            Conexao = New OleDbConnection(ConnectionString)
            Conexao.Open()
            cmd = New OleDbCommand("select sum(valor) as Recebido from caixa where documento = ? and DC = 'C'", Conexao)
            cmd.Parameters.AddWithValue("@documento", CStr(NúmeroDoPedido))
            MyDR = cmd.ExecuteReader()
            If MyDR.Read AndAlso Not IsDBNull(MyDR("Recebido")) Then Soma = MyDR("Recebido")
            MyDR.Close()
        Catch ex As Exception
            MsgBox("Erro Durante a Leitura da Tabela Caixa: " & ex.Message, MsgBoxStyle.Critical)
        Finally
            Conexao.Close()
        End Try
        Return Soma
    End Function

    Private Sub FrmTelaReceber_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            BtnCancelar.PerformClick()
        End If
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            If ComboTipoRecebto.Focused Then
                txtValorRecebto.Select()
            Else
                BtnConfirmar.PerformClick()
            End If
        End If
    End Sub

    Private Sub BtnCancelar_Click(sender As Object, e As EventArgs) Handles BtnCancelar.Click
        If Pagamentos > 0 Then
            If MsgBox("Pagamentos já lançados ficam gravados, saldo a receber R$ " & FormatNumber(Restante, 2) & ". Sair ?", vbQuestion + vbYesNo) = vbNo Then Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub BtnConfirmar_Click(sender As Object, e As EventArgs) Handles BtnConfirmar.Click
        Dim ValorRecebido As Decimal
        If Not Decimal.TryParse(txtValorRecebto.Text, ValorRecebido) OrElse ValorRecebido <= 0 Then
            MsgBox("Valor recebido inválido.", vbCritical)
            txtValorRecebto.Select()
            Exit Sub
        End If
        Dim Forma As String = ComboTipoRecebto.Text
        If Forma = "Outros" Then
            ' The other payment methods come from the formapagto table.
            ws_FormaPagamento = ""
            FrmFormaPagamento.ShowDialog()
            If ws_FormaPagamento = "" Then Exit Sub
            Forma = ws_FormaPagamento
        End If
        Dim Valor As Decimal = ValorRecebido
        Dim Troco As Decimal = 0
        If ValorRecebido > Restante Then
            If Forma <> "Dinheiro" Then
                MsgBox("Valor maior que o saldo a receber, troco somente em dinheiro.", vbCritical)
                txtValorRecebto.Select()
                Exit Sub
            End If
            Troco = ValorRecebido - Restante
            Valor = Restante
        End If

        Dim ObsPagto As String = ""
        If Forma = "Cartão Crédito" Then
            WS_PARCELAS = 1
            FrmParcelamento.ShowDialog()
            ObsPagto = "Parcelado em " & WS_PARCELAS & "x"
        End If
        If Forma.StartsWith("Cartão") AndAlso Fu_le_Meuini("PDV", "ListarEquipamentos", 3).Trim.ToUpper = "S" Then
            FrmDocumentos.ShowDialog()
        End If
        If Fu_le_Meuini("PDV", "PedirObservacao", 3).Trim.ToUpper = "S" Then
            FrmObs.txtObs.Text = ""
            FrmObs.ShowDialog()
            ObsPagto = Trim(ObsPagto & " " & FrmObs.txtObs.Text.Trim)
        End If

        lançamento = GravarPagamento(Forma, Valor, ValorRecebido, ObsPagto)
        If lançamento = 0 Then Exit Sub
        Pagamentos += 1
        ' Card payments take the network and the authorisation code on the row just written.
        If Forma.StartsWith("Cartão") Then Credenciadora.ShowDialog()

        Restante -= Valor
        txtTroco.Text = FormatNumber(Troco, 2)
        lblRestante.Text = FormatNumber(Restante, 2)
        If Restante > 0 Then
            txtValorRecebto.Text = FormatNumber(Restante, 2)
            txtValorRecebto.Select()
            Exit Sub
        End If
        Finalizar(Troco)
    End Sub

    ''' <summary>
    ''' Writes one credit row in caixa for the order and returns its lançamento (0 on failure).
    ''' Valor is what goes to the order; valorrecebido is what was handed over, change included.
    ''' </summary>
    Private Function GravarPagamento(Forma As String, Valor As Decimal, ValorRecebido As Decimal, ObsPagto As String) As Integer
        Dim Lanc As Integer = 0
        Try
            Conexao = New OleDbConnection(ConnectionString)
            If Conexao.State = ConnectionState.Closed Then Conexao.Open()
            cmd = New OleDbCommand("select max(lançamento) as CodigoMax from caixa", Conexao)
            MyDR = cmd.ExecuteReader()
            Lanc = 1
            If MyDR.Read AndAlso Not IsDBNull(MyDR("CodigoMax")) Then Lanc = MyDR("CodigoMax") + 1
            MyDR.Close()

            Sql = "INSERT INTO Caixa(lançamento, Data, DC, Recebimento, Valor, documento, banco, agência, vencto, pedidos, movto, valorrecebido, operador, obs)"
            Sql = Sql & " values (?, ?, 'C', ?, ?, ?, ' ', ' ', ?, ?, '0', ?, ?, ?)"
            cmd = New OleDbCommand(Sql, Conexao)
            cmd.Parameters.AddWithValue("@lancamento", Lanc)
            cmd.Parameters.AddWithValue("@data", Today)
            cmd.Parameters.AddWithValue("@recebimento", Forma)
            cmd.Parameters.AddWithValue("@valor", Valor)
            cmd.Parameters.AddWithValue("@documento", CStr(NúmeroDoPedido))
            cmd.Parameters.AddWithValue("@vencto", Today)
            cmd.Parameters.AddWithValue("@pedidos", CStr(NúmeroDoPedido))
            cmd.Parameters.AddWithValue("@valorrecebido", ValorRecebido)
            cmd.Parameters.AddWithValue("@operador", CStr(CódigoOperador))
            cmd.Parameters.AddWithValue("@obs", ObsPagto)
            cmd.ExecuteNonQuery()
            log(Now & " - PDV - Recebimento pedido " & NúmeroDoPedido & " " & Forma & " R$ " & FormatNumber(Valor, 2), App_Path() & "LOGPDV.dat")
        Catch ex As Exception
            MsgBox("Erro ao gravar recebimento: " & ex.Message, MsgBoxStyle.Critical)
            Lanc = 0
        Finally
            Conexao.Close()
        End Try
        Return Lanc
    End Function

    ''' <summary>
    ''' Once the order is paid: stock out, fiscal coupon and receipt as the ini asks, and for a
    ''' sale from the sale screen the screen is cleared for the next one.
    ''' </summary>
    Private Sub Finalizar(Troco As Decimal)
        Dim DaVenda As Boolean = WS_Opção <> "Receber"
        Cursor = Cursors.WaitCursor
        If DaVenda Then FrmPrincipal.GravarHeaderDoPedido(NúmeroDoPedido)
        ' O pedido pago fica recebido (status '1'), como em FrmRecebimento.
        Conexao = New OleDbConnection(ConnectionString) : Conexao.Open()
        cmd = New OleDbCommand("update pedidos set status = '1' where número = ?", Conexao)
        cmd.Parameters.AddWithValue("?", Val(NúmeroDoPedido)) : cmd.ExecuteNonQuery() : Conexao.Close()
        FrmRecebimento.BaixarEstoque(NúmeroDoPedido)
        Cursor = Cursors.Default
        If Fu_le_Meuini("PDV", "imprimirecfacbr", 3).Trim.ToUpper = "S" Then
            FrmRecebimento.ImprimirECFACBR(NúmeroDoPedido, ws_cpf)
        End If
        If Troco > 0 Then MsgBox("Troco R$ " & FormatNumber(Troco, 2), MsgBoxStyle.Information)

        ' The receipt takes the change from txtTroco unless Tela is "procurarpedido".
        Tela = "TelaReceber"
        If Fu_le_Meuini("pedido", "imprimir", 3).Trim.ToUpper = "S" Then
            If Fu_le_Meuini("pedido", "PerguntarImprimir", 3).Trim.ToUpper <> "S" OrElse MsgBox("Confirma impressão do pedido?", vbQuestion + vbYesNo) = vbYes Then
                Dim imp As New cImpressao_Cupom_Nao_Fiscal
                imp.ImprimirSegundaVia()
            End If
        End If
        If Fu_le_Meuini("PDV", "AvisarEmitirSat", 3).Trim.ToUpper = "S" Then
            MsgBox("Atenção! Emitir o cupom fiscal do pedido " & NúmeroDoPedido & ".", MsgBoxStyle.Information)
        End If

        If DaVenda Then
            FrmCodCliente.txtCodCli.Text = ""
            FrmPrincipal.Label10.Text = ""
            NúmeroDoPedido = 0
            ListaDeComandas.Clear()
            PedidosEmComandas.Clear()
            FrmPrincipal.LimparTelaPrincipal()
            FrmPrincipal.LimparTelaItens()
        End If
        Me.Close()
    End Sub
End Class
End Namespace
