Imports System.Data.SqlClient

Namespace Pdv.BLL
    ''' <summary>
    ''' Forwards every order query to one DAO.Pedidos created with the instance; only
    ''' ConsultarPedido declares a return type, the rest return Object.
    ''' </summary>
    Public Class Pedidos

        Dim DAOPedidos As New DAO.Pedidos
        ''' <summary>
        ''' Returns a typed List(Of Pdv.Model.Pedidos), letting callers use the rows without
        ''' casting.
        ''' </summary>
        Function ConsultarPedido(NúmeroDoPedido As String) As List(Of Pdv.Model.Pedidos)
            Return DAOPedidos.ConsultarPedido(NúmeroDoPedido)
        End Function

        Function ConsultarPedidoItens(NúmeroDoPedido As String)
            Return DAOPedidos.ConsultarPedidoItens(NúmeroDoPedido)
        End Function

        Function ConsultarPedidoItensPorProduto(NúmeroDoPedido As String, produto As String)
            Return DAOPedidos.ConsultarPedidoItensPorProduto(NúmeroDoPedido, produto)
        End Function
        ''' <summary>
        ''' Forwards to the DAO's ConsultarPedidoseupedido with the same order number text.
        ''' </summary>
        Function ConsultarPedidoSeuPedido(NúmeroDoPedido As String)
            Return DAOPedidos.ConsultarPedidoseupedido(NúmeroDoPedido)
        End Function

        ''' <summary>
        ''' flag and data are passed in that order; the same pair also drives
        ''' ConsultarPedidosPorVendedor.
        ''' </summary>
        Function ConsultarLotePedidos(flag As String, data As Date)
            Return DAOPedidos.ConsultarLotePedidos(flag, data)
        End Function

        Function ConsultarComandaItens(NumComanda As String)
            Return DAOPedidos.ConsultarComandaItens(NumComanda)
        End Function

        ''' <summary>
        ''' Calls the DAO's ConsultarPróximaComandas, with the comanda number passed unchanged.
        ''' </summary>
        Function ConsultarPróximaComanda(NumComanda As String)
            Return DAOPedidos.ConsultarPróximaComandas(NumComanda)
        End Function

        Function ConsultarPedidosPorVendedor(flag As String, data As Date)
            Return DAOPedidos.ConsultarPedidosPorVendedor(flag, data)
        End Function

        Function ConsultarPedidosPorData(data As Date)
            Return DAOPedidos.ConsultarPedidosPorData(data)
        End Function

        ''' <summary>
        ''' Combines the order number text with a lançamento number given as a Double.
        ''' </summary>
        Function ConsultarPedidoPorLançamento(NúmeroDoPedido As String, ByVal lançamento As Double)
            Return DAOPedidos.ConsultarPedidoPorLançamento(NúmeroDoPedido, lançamento)
        End Function

    End Class

End Namespace
