Namespace Pdv
Public Class BLLProdutos
    ''' <summary>
    ''' Returns the product for the CF-e item, or Nothing when the code is not registered.
    ''' </summary>
    Public Shared Function ConsultarProdutos(ByVal Codigo As String) As Model_Produtos
        Dim oProdutos As New BLL.Produtos
        ' The SAT extract calls this while it reads the order's items through the shared MyDR.
        Dim Leitor As OleDb.OleDbDataReader = MyDR
        Dim Produto As Model.Produtos = oProdutos.ConsultarProdutoPorCódigo(Codigo)
        MyDR = Leitor
        If Produto Is Nothing Then Return Nothing
        Dim ModelProduto As New Model_Produtos
        With ModelProduto
            .Codigo = Trim(Produto.estoque_codigo)
            .Descricao = Trim(Produto.estoque_descrição)
            .NCM = Trim(Produto.NCM)
            .cfop = If(Produto.cfop, "")
            .Unidade = Trim(Produto.estoque_unidade)
            .CEST = If(Produto.Cest, "")
            .SitTributária = Trim(Produto.SitTributária)
            .Tributo = Val(Produto.Tributo)
            .TributoST = Val(Produto.TributoST)
            .Icms = Val(Produto.estoque_icms)
        End With
        Return ModelProduto
    End Function
End Class

Public Class BLLPedidoItens
    ''' <summary>
    ''' Loads the item rows of the order (not its header, lançamento 0) into ListaItensDoPedido,
    ''' replacing what it held.
    ''' </summary>
    Public Shared Sub ConsultarPedidoItens(ByVal NumeroPedido As String)
        Dim oPedidos As New BLL.Pedidos
        Dim Linhas As List(Of Model.Pedidos) = oPedidos.ConsultarPedidoItens(NumeroPedido)
        ListaItensDoPedido.Clear()
        If Linhas Is Nothing Then Exit Sub
        For Each Linha As Model.Pedidos In Linhas
            If Linha.lançamento <> 0 Then ListaItensDoPedido.Add(Linha)
        Next
    End Sub
End Class

Public Class BLLPedidoTotais
    ''' <summary>
    ''' Client and observation from the order's header, and the total of its items (quantity times
    ''' unit price less the item discount). Nothing when the order does not exist.
    ''' </summary>
    Public Shared Function ConsultarPedidoTotais(ByVal NumeroPedido As String) As Model_PedidoTotais
        Dim oPedidos As New BLL.Pedidos
        Dim Linhas As List(Of Model.Pedidos) = oPedidos.ConsultarPedidoItens(NumeroPedido)
        If Linhas Is Nothing Then Return Nothing
        Dim Totais As New Model_PedidoTotais
        Dim Cabecalho As Model.Pedidos = Linhas.Find(Function(l) l.lançamento = 0)
        If Cabecalho Is Nothing Then Cabecalho = Linhas(0)
        Totais.cliente = CStr(Cabecalho.cliente)
        Totais.obs = If(Cabecalho.obs, "")
        For Each Linha As Model.Pedidos In Linhas
            If Linha.lançamento <> 0 Then Totais.valor += Linha.qte * Linha.valor - Linha.desconto
        Next
        Return Totais
    End Function
End Class
End Namespace
