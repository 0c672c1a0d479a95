Imports System.Data.OleDb
Imports System.Data
Imports Pdv.Model
Namespace Pdv.DAO
Public Class Pedidos
    ''' <summary>
    ''' Every row of the order, the header (lançamento 0) first.
    ''' </summary>
    Public Function ConsultarPedido(ByVal NúmeroDoPedido As String) As List(Of Model.Pedidos)

        MySql = "select * from pedidos where número = ? order by lançamento"
        Return ConsultarLista(MySql, Val(NúmeroDoPedido))

    End Function
    ''' <summary>
    ''' The rows of the order in entry order, its header (lançamento 0, product "00000") among them.
    ''' </summary>
    Public Function ConsultarPedidoItens(ByVal NúmeroDoPedido As String)

        MySql = "select * from pedidos where número = ? order by lançamento"
        Return ConsultarLista(MySql, Val(NúmeroDoPedido))

    End Function
    Public Function ConsultarPedidoItensPorProduto(ByVal NúmeroDoPedido As String, ByVal Produto As String)

        MySql = "select * from pedidos where número = ? and produto = ? order by lançamento"
        Return ConsultarLista(MySql, Val(NúmeroDoPedido), Produto)

    End Function
    Public Function ConsultarPedidoseupedido(ByVal SeuPedido As String)

        MySql = "select * from pedidos where SeuPedido = ? order by número, lançamento"
        Return ConsultarLista(MySql, SeuPedido)

    End Function
    ''' <summary>
    ''' Headers of the orders of the day that carry this flag.
    ''' </summary>
    Public Function ConsultarLotePedidos(ByVal Flag As String, ByVal Data As Date)

        MySql = "select * from pedidos where flag = ? and data = ? and lançamento = 0 order by número"
        Return ConsultarLista(MySql, Flag, Data.Date)

    End Function
    ''' <summary>
    ''' Rows of the orders still open (flag "0") on this ticket, or Nothing when the ticket is free.
    ''' </summary>
    Public Function ConsultarComandaItens(ByVal NumComanda As String)

        MySql = "select * from pedidos where comanda = ? and flag = '0' order by número, lançamento"
        Return ConsultarLista(MySql, NumComanda)

    End Function
    ''' <summary>
    ''' Headers of the open orders kept under this ticket number; Nothing when none is open there.
    ''' </summary>
    Public Function ConsultarPróximaComandas(ByVal NumComanda As String)

        MySql = "select * from pedidos where comanda = ? and flag = '0' and lançamento = 0 order by número"
        Return ConsultarLista(MySql, NumComanda)

    End Function
    Public Function ConsultarPedidosPorVendedor(ByVal Vendedor As String, ByVal Data As Date)

        MySql = "select * from pedidos where vendedor = ? and data = ? and lançamento = 0 order by número"
        Return ConsultarLista(MySql, Val(Vendedor), Data.Date)

    End Function
    Public Function ConsultarPedidosPorData(ByVal Data As Date)

        MySql = "select * from pedidos where data = ? and lançamento = 0 order by número"
        Return ConsultarLista(MySql, Data.Date)

    End Function
    Public Function ConsultarPedidoPorLançamento(ByVal NúmeroDoPedido As String, ByVal Lançamento As Double)

        MySql = "select * from pedidos where número = ? and lançamento = ?"
        Return ConsultarLista(MySql, Val(NúmeroDoPedido), Lançamento)

    End Function

    ''' <summary>
    ''' First matching row, or Nothing when none matches. "?" markers are bound by position.
    ''' </summary>
    Private Function Consultar(ByVal mysql As String, ByVal ParamArray valores() As Object)
        Dim lista As List(Of Model.Pedidos) = ConsultarLista(mysql, valores)
        If lista Is Nothing Then Return Nothing
        Return lista(0)
    End Function
    Private Function ConsultarLista(ByVal mysql As String, ByVal ParamArray valores() As Object) As List(Of Model.Pedidos)
        Return ConsultarModelos(Of Model.Pedidos)(ConnectionString, mysql, valores)
    End Function
End Class
End Namespace
