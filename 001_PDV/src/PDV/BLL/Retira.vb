Imports System.Data.SqlClient
Namespace Pdv.BLL

    ''' <summary>
    ''' Forwards each retira query to one DAO.Retira per instance, passing arguments unchanged and
    ''' returning results as Object.
    ''' </summary>
    Public Class Retira

        Dim DAORetira As New DAO.Retira
        Function ConsultarRetiraporCliente(código As String)
            Return DAORetira.ConsultarRetiraporCliente(código)
        End Function
        ''' <summary>
        ''' Same client code as ConsultarRetiraporCliente, sent to the DAO's EmAberto variant.
        ''' </summary>
        Function ConsultarRetiraporClienteEmAberto(código As String)
            Return DAORetira.ConsultarRetiraporClienteEmAberto(código)
        End Function
        ''' <summary>
        ''' Per-client period lookup; ConsultarRetiraPorPeríodoTodos below takes the same período
        ''' text without a client.
        ''' </summary>
        Function ConsultarRetiraPorPeríodo(cliente As String, período As String)
            Return DAORetira.ConsultarRetiraPorPeríodo(cliente, período)
        End Function
        Function ConsultarRetiraPorPeríodoTodos(período As String)
            Return DAORetira.ConsultarRetiraPorPeríodoTodos(período)
        End Function
        Function ConsultarRetiraporPedido(número As String)
            Return DAORetira.ConsultarRetiraPorPedido(número)
        End Function
        ''' <summary>
        ''' Takes the pedido número followed by Produto, forwarded in that order.
        ''' </summary>
        Function ConsultarRetiraporPedidoProduto(número As String, Produto As String)
            Return DAORetira.ConsultarRetiraPorPedidoProduto(número, Produto)
        End Function

    End Class

End Namespace
