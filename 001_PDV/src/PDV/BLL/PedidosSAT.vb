Imports System.Data.SqlClient

Namespace Pdv.BLL
    ''' <summary>
    ''' Each lookup first overwrites the shared CaixaModulo.MySql with matching query text, then
    ''' calls the DAO with the same argument.
    ''' </summary>
    Public Class PedidosSAT

        Dim DAOPedidosSAT As New DAO.PedidosSAT
        Function ConsultarPorPedido(NúmeroDoPedido As Double)
            ' Pedido 123 yields "select * from pedidossat where pedido= 123".
            CaixaModulo.MySql = "select * from pedidossat where pedido= " & NúmeroDoPedido
            Return DAOPedidosSAT.ConsultarPorPedido(NúmeroDoPedido)
        End Function

        Function ConsultarPorCFe(nCFE As Double)
            CaixaModulo.MySql = "select * from pedidossat where nCfe= " & nCFE
            Return DAOPedidosSAT.ConsultarPorCFe(nCFE)
        End Function

        Function ConsultarPorChave(Chave As String)
            ' Only the key is quoted; the numeric lookups insert bare numbers.
            CaixaModulo.MySql = "select * from pedidossat where chave= '" & Chave & "'"
            Return DAOPedidosSAT.ConsultarPorChave(Chave)
        End Function

    End Class
End Namespace
