Imports System.Data.OleDb

Namespace Pdv
Partial Public Class cGerenciamento_de_Pagamento

    ''' <summary>
    ''' Receives the orders chosen in the Caixa grid (one customer) with the amounts given in
    ''' TelaRecebimento (formapagto.Valor). Each order gets its stock out ([Caixa]BaixarEstoque)
    ''' and status '1'; the payments go to caixa once, on the last order, and one fiscal coupon
    ''' covers all the orders (GerandoCFe). The change (troco, worked out by TelaRecebimento) comes
    ''' off the cash payment.
    ''' </summary>
    Public Sub ReceberPedidos(Pedidos As List(Of String))
        Recebidos = Pedidos
        For Each Pedido As String In Pedidos
            UltimoPedido = Pedido
            If mVariaveisConfig.BaixaEstoqueCaixa = "S" Then
                Dim Itens As New DataTable
                Try
                    Conexao = New OleDbConnection(ConnectionString)
                    Conexao.Open()
                    Dim daItens As New OleDbDataAdapter("select produto, qte from pedidos where número = ? and lançamento <> 0", Conexao)
                    daItens.SelectCommand.Parameters.AddWithValue("@numero", Pedido)
                    daItens.Fill(Itens)
                    For Each Item As DataRow In Itens.Rows
                        Baixa_De_Estoque("" & Item("produto"), "" & Item("qte"))
                    Next
                Catch ex As Exception
                    MsgBox("Erro na baixa de estoque do pedido " & Pedido & ": " & ex.Message, vbCritical, "Erro")
                End Try
            End If
            Mudando_Status()
        Next

        Dim Pagamentos As New DataTable
        Try
            Conexao = New OleDbConnection(ConnectionString)
            Conexao.Open()
            Dim daPagto As New OleDbDataAdapter("select DescriçãoPagto, Valor, Tipo from formapagto where Valor > 0", Conexao)
            daPagto.Fill(Pagamentos)
            For Each Pagto As DataRow In Pagamentos.Rows
                DescriDePagtoTelaRecebimento = "" & Pagto("DescriçãoPagto")
                ValorPagtoTelaRecebimento = Pagto("Valor")
                TipoDoPagtoTelaRecebimento = Trim("" & Pagto("Tipo"))
                If TipoDoPagtoTelaRecebimento = "DIN" AndAlso troco > 0 Then
                    Dim Desconta As Double = Math.Min(troco, ValorPagtoTelaRecebimento)
                    ValorPagtoTelaRecebimento -= Desconta
                    troco -= Desconta
                    If ValorPagtoTelaRecebimento <= 0 Then Continue For
                End If
                InserePedidosNoCaixa()
            Next
            log(Now & " Caixa - Recebidos os pedidos: " & String.Join(",", Pedidos), App_Path() & "LOGPDV.dat")
        Catch ex As Exception
            MsgBox("Erro Ao Gravar No Caixa: " & ex.Message, vbCritical, "Erro")
        Finally
            Conexao.Close()
        End Try

        ' The CF-e takes its payments from the caixa rows just written (classGeraVendaSAT.PAGAMENTO).
        TipoEmissaoSAT = "Busca"
        Metodo_de_Impressao_Fiscal()
        TipoEmissaoSAT = ""
        Limpando_Dados()
    End Sub

    Private Recebidos As New List(Of String)

    ''' <summary>
    ''' The CF-e of one payment: the order's own, or, for several orders, one CF-e joining their
    ''' items as the manual CF-e does (cGeraXMLVenda_Manual), with the payments of the last one.
    ''' </summary>
    Private Sub GerandoCFe()
        If Recebidos.Count = 1 Then
            Call New classGeraVendaSAT().GerandoVendaSAT(UltimoPedido)
        Else
            xmlVENDA = ""
            Dim VendaManual As New cGeraXMLVenda_Manual
            VendaManual.ListaPedidos.AddRange(Recebidos)
            VendaManual.Gerando_XML_VendaManual()
            Classe_ImpManual.EnviandoCFe(Recebidos)
        End If
    End Sub

End Class
End Namespace
