Imports System
Imports System.Diagnostics
Imports BarcodeLib
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.IO.Ports
Imports System.Collections.Generic

Namespace Pdv
Partial Public Class FrmPrincipal
    Inherits System.Windows.Forms.Form

    Dim Ocaixa As BLL.Caixa
    Dim Caixax As Model.Caixa
    Dim oRetira As BLL.Retira
    Dim Retira As List(Of Model.Retira)
    Dim ItemSelecionado As Integer

    Private Sub ExcluirPedido()
        'Exclusão do pedido de venda
        'zerar as informações do módulo

        If DataGridViewItens.Rows.Count > 0 Then
            If UtilizarComanda = True Then
                'Verifica se existe numero de comanda e se não existe itens lançados nele
                ListaDePedidos = OListaDePedidos.ConsultarComandaItens(NúmeroComanda)
                If ListaDePedidos IsNot Nothing Then
                    MsgBox("Comanda não pode ser excluída.", vbCritical)
                    Exit Sub
                End If
            End If
            'Verifica se já foi recebido
            Caixax = Ocaixa.ConsultarcaixaPorDocumento(NúmeroDoPedido)
            If Caixax IsNot Nothing Then
                MsgBox("Pedido já foi recebido, não pode ser excluído.", vbCritical)
                Exit Sub
            End If
            If MsgBox("Deseja Excluir Todos os Itens do Pedido?", vbQuestion + vbYesNo) <> vbYes Then Exit Sub
            If TipoBcoDados = "SQL" Then
                MySql = "delete  from pedidos where número = ?"
            Else
                MySql = "delete * from pedidos where número = ?"
            End If
            Try
                Conexao = New OleDbConnection(ConnectionString)
                If Conexao.State = ConnectionState.Closed Then Conexao.Open()
                cmd = New OleDbCommand(MySql, Conexao)
                cmd.CommandText = MySql
                cmd.Parameters.AddWithValue("@número", Val(NúmeroDoPedido))
                cmd.ExecuteNonQuery()
                'Limpa as informações
                Label10.Text = ""
                ws_codcli = 0
            Catch ex As Exception
                MsgBox("Erro Limpando Pedido: " & Err.Description & " " & Err.Description)
            End Try
            Conexao.Close()
        End If
        DataGridViewItens.DataSource = Nothing
        LimparTelaPrincipal()
        txtComanda.Text = ""
        ListaDeComandas.Clear()
        NúmeroComanda = 0
        NúmeroDoPedido = 0
    End Sub
    Public Sub LimparTelaItens()
        DataGridViewItens.DataSource = Nothing
        LimparTelaPrincipal()
        txtComanda.Text = ""
        ListaDeComandas.Clear()
        NúmeroComanda = 0
        TxtCódigoProduto.Focus()
    End Sub

    Public Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click
        ExcluirPedido()
    End Sub
    Private Sub TxtValor_TextChanged(sender As Object, e As EventArgs)

    End Sub
    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click
        procuraprodutos.Show()
    End Sub

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click
        WS_Opção = ""
        If NúmeroDoPedido > 0 Then
            MsgBox("Operação não permitida, finalizar a venda", vbInformation)
            Exit Sub
        End If
        'REGISTRAR NO ARQUIVO LOGPDV.DAT
        MeuLog.log(String.Format(Now & " - " & "PDV - Abrindo explorar pedidos"), App_Path() & "LOGPDV.dat")
        frmProcurarPedido.ShowDialog()
    End Sub
    Private Sub Label9_Click(sender As Object, e As EventArgs) Handles Label9.Click
        ExplorarClientes.ShowDialog()
    End Sub

    Private Sub Label8_Click(sender As Object, e As EventArgs) Handles Label8.Click
        SendKeys.Send("{escape}")
    End Sub
    Private Sub VerificarLicença()
        Dim SenhaDecod As String
        Dim DataArq As Date
        SenhaDecod = GetSetting("Garmevio", "SISTEMA", "LICENCA", "")
        CripSenha(SenhaDecod)
        If Trim(ResultSenha) = "" Then
            If Dir(App_Path() & "\atualizarversao.exe") = "" Then
                MsgBox("Verificar Arquivo de Licença.", vbCritical)
                End
            Else
                Shell(App_Path() & "\atualizarversao.exe")
                End
            End If
        End If
        DataArq = CDate(ResultSenha)

        If DateDiff("d", Today, CDate(DataArq)) < 0 Then
            MsgBox("Esta Versão do Sistema Esta Desatualizada." & vbNewLine _
                   & " Entre em Contato com o Suporte, Para Atualização.",
                   vbCritical)
            End
        ElseIf DateDiff("d", Today, CDate(DataArq)) < 16 Then
            MsgBox("Esta Versão do Sistema Esta Desatualizada." & vbNewLine _
                   & "Entre em Contato com o Suporte, Para Atualização, Urgente Até o Dia: " & CDate(DataArq), vbCritical)
        ElseIf DateDiff("d", Today, CDate(DataArq)) < 30 Then
            MsgBox("Atenção! O Sistema Precisa Ser Atualizado." & vbNewLine _
                   & "Entre em Contato com o Suporte O mais Breve Possível. ", vbCritical)
        End If
    End Sub

    Function CripSenha(ByVal strSenha As String) As String
        Dim i As Integer
        Dim ASCIITexto As String
        Dim ASCIISenha As String

        strSenha = Trim(strSenha)
        For i = 1 To Len(strSenha)
            ASCIITexto = Asc(Mid(strSenha, i, 1))
            ASCIITexto = Chr((Trim(Str(((Val(ASCIITexto)) Xor (i * 2))))))
            ASCIISenha = ASCIISenha & ASCIITexto
        Next i

        CripSenha = ASCIISenha
        ResultSenha = ASCIISenha
    End Function

    Private Sub FrmPrincipal_LocationChanged(sender As Object, e As EventArgs)

    End Sub


    Private Sub TxtCódigoProduto_MouseDown(sender As Object, e As MouseEventArgs) Handles TxtCódigoProduto.MouseDown

    End Sub

    Private Sub Label11_Click(sender As Object, e As EventArgs) Handles Label11.Click

    End Sub

    Private Sub TxtCódigoProduto_LostFocus(sender As Object, e As EventArgs) Handles TxtCódigoProduto.LostFocus

    End Sub

    Private Sub TxtCódigoProduto_Layout(sender As Object, e As LayoutEventArgs) Handles TxtCódigoProduto.Layout

    End Sub

    Private Sub FrmPrincipal_FormClosing(sender As Object, e As FormClosingEventArgs)
        If DataGridViewItens.Rows.Count = 0 Then
            EncerrarTela()
            End
        Else
            MsgBox("Existem itens em aberto, utilizar 'limpar tela'", vbCritical)
            e.Cancel = True
        End If
    End Sub
    Public Sub EncerrarTela()
        Dim ACBRRodando As Process()
        Dim processo As Process


        If Fu_le_Meuini("pdv", "fecharAcbr", 3).Trim.ToUpper = "S" Then
            ws_erro = 1
            ACBRRodando = Process.GetProcessesByName("ACBrMonitor")
            For Each processo In ACBRRodando

                ws_erro = 0
            Next

            If ws_erro = 0 Then
                ACBRRodando = Process.GetProcessesByName("ACBrMonitor")
                For Each processo In ACBRRodando
                    processo.Kill()
                Next
            End If
        End If

        If Fu_le_Meuini("PDV", "UtilizarOffLine", 3).Trim.ToUpper = "S" Then
            Try
                MySql = " select max(número) as número from pedidos"
                If Conexao.State = ConnectionState.Closed Then Conexao.Open()
                cmd = New OleDbCommand(MySql, Conexao)
                MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                If MyDR.Read() Then
                    ConexaoGarmevio = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "\emp01.mdb;User Id=admin;Password=;")
                    If ConexaoGarmevio.State = ConnectionState.Closed Then ConexaoGarmevio.Open()
                    Try
                        MySql = "update status set pedidovenda=" & MyDR("número")
                        cmd = New OleDbCommand(MySql, ConexaoGarmevio)
                        cmd.CommandText = MySql
                        cmd.ExecuteNonQuery()
                        'Registrar LOG
                        MeuLog.log(String.Format(Now & " - " & "PDV - OFF-Line - Status atualizado pedido: " & NúmeroDoPedido), App_Path() & "LOGPDV.dat")
                    Catch ex As Exception
                        MsgBox(Err.Description)
                        'Registrar LOG
                        MeuLog.log(String.Format(Now & " - " & "PDV - OFF-Line - Erro atualizando status - " & Err.Description & " - " & MySql), App_Path() & "LOGPDV.dat")
                    End Try
                Else
                    MsgBox("Erro Durante Leitura do último pedido no banco local.", MsgBoxStyle.Information, "Catálogo de Produtos")
                End If
            Catch ex As Exception
            End Try

        End If
        '--- EXIBIR MENSAGEM DO RETIRAS DO AGRUPAMENTO DE PEDIDOS.
        Try
            MySql = " Select count(*) as retiras From retirada Where Data >= #" & Format(Today, "MM/dd/yyyy") & "# And pedidoagrupado <> '' and flag <> 'P' "
            If Conexao.State = ConnectionState.Closed Then Conexao.Open()
            cmd = New OleDbCommand(MySql, Conexao)
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.Read Then
                If MyDR("retiras") > 0 Then
                    MsgBox("Atenção, Existem " & MyDR("retiras") & " retiras agrupadas sem recebimento, verificar.", vbCritical)
                    MeuLog.log(String.Format(Now & " - " & "PDV - existem  " & MyDR("retiras") & " retiras agrupadas sem recebimento."), App_Path() & "LOGPDV.dat")
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ListListaItens_KeyDown(sender As Object, e As KeyEventArgs)
    End Sub

    Private Sub DataGridViewItens_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridViewItens.CellMouseClick
        If e.Button = MouseButtons.Right Then
            ContextMenuStrip1.Show(Cursor.Position)
        End If
    End Sub



    Private Sub DataGridViewItens_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridViewItens.CellDoubleClick
        For Each index In DataGridViewItens.Rows
            If DataGridViewItens.Rows(index.index).Selected Then
                ItemSelecionado = DataGridViewItens.Rows(index.index).Cells(1).Value
                If MsgBox("Confirma Exclusão do Item " & ItemSelecionado & "?", MsgBoxStyle.Question + vbYesNo) = vbYes Then
                    ExcluirItemNoPedido(ItemSelecionado)
                    ExibirDatagrid()
                    Recalcular_QteItens()
                End If
                Exit For
            End If
        Next
    End Sub


    Private Sub Receber_Retira()
        'Preciso verificar se já foram gravados os itens na retira
        Retira = oRetira.ConsultarRetiraporPedido(NúmeroDoPedido)
        If Retira IsNot Nothing Then
            MsgBox("Atenção!!, já existe retira para o pedido: " & NúmeroDoPedido & ", para o cliente: " & ws_codcli & " Operação cancelada.", vbCritical)
            ''REGISTRAR NO ARQUIVO LOGPDV.DAT
            MeuLog.log(String.Format(Now & " - " & "PDV Já existe retira para o pedido: " & NúmeroDoPedido & " cliente: " & ws_codcli), App_Path() & "LOGPDV.dat")
            ws_erro = 1
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        'Gravar o Cabeçalho do Pedido de Venda (para gerar confirmação mais tarde
        GravarHeaderDoPedido(NúmeroDoPedido)

        'Baixar o  estoque de produtos (retira)
        FrmRecebimento.BaixarEstoque(NúmeroDoPedido)

        If ws_codcli > 0 Then
            FrmRecebimento.GravandoRetira()
        End If
        Me.Cursor = Cursors.Default
        If Fu_le_Meuini("pedido", "imprimir", 3).Trim.ToUpper = "S" Then
            If Fu_le_Meuini("pedido", "PerguntarImprimir", 3).Trim.ToUpper = "S" Then
                If MsgBox("Confirma impressão do pedido?", vbQuestion + vbYesNo) = vbYes Then
                    Dim ImprimirCupom As New cImpressao_Cupom_Nao_Fiscal
                    ImprimirCupom.ImprimirSegundaVia()
                End If
            End If
        End If
        If Fu_le_Meuini("PDV", "imprimirSegundaVia", 3).Trim.ToUpper = "S" Then
            'Está ligado para imprimir 2 cópias
            If Fu_le_Meuini("pedido", "PerguntarImprimir", 3).Trim.ToUpper = "S" Then
                If MsgBox("Confirma impressão do pedido?", vbQuestion + vbYesNo) = vbYes Then
                    Dim ImprimirCupom As New cImpressao_Cupom_Nao_Fiscal
                    ImprimirCupom.ImprimirSegundaVia()
                End If
            End If
        End If
        NúmeroDoPedido = 0
        ListaDeComandas.Clear()
        PedidosEmComandas.Clear()
        LimparTelaPrincipal()
        LimparTelaItens()
    End Sub
End Class
End Namespace
