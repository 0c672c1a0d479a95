Imports System.Data.SqlClient
Namespace Pdv.BLL
    ''' <summary>
    ''' Subset of the Pedidos queries routed to DAO.PedidosOFF; ConsultarPedido keeps the same typed
    ''' List(Of Pdv.Model.Pedidos) result.
    ''' </summary>
    Public Class PedidosOFF

        Dim DAOPedidosOFF As New DAO.PedidosOFF
        Function ConsultarPedido(NúmeroDoPedido As String) As List(Of Pdv.Model.Pedidos)
            Return DAOPedidosOFF.ConsultarPedido(NúmeroDoPedido)
        End Function

        Function ConsultarPedidosPorData(data As Date)
            Return DAOPedidosOFF.ConsultarPedidosPorData(data)
        End Function

        ''' <summary>
        ''' Forwards to the DAO's ConsultarPedidosPorDataLançamentoZero with the date unchanged.
        ''' </summary>
        Function ConsultarPedidoPorDataLançamentoZero(Data As Date)
            Return DAOPedidosOFF.ConsultarPedidosPorDataLançamentoZero(Data)
        End Function


    End Class
End Namespace
