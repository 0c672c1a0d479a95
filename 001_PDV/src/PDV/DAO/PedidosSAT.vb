Imports System.Data.OleDb
Imports System.Data
Imports Pdv.Model
Namespace Pdv.DAO
Public Class PedidosSAT
    ''' <summary>
    ''' Returns an Object holding a Model.PedidosSat or Nothing. The order number is bound as a
    ''' Double.
    ''' </summary>
    Public Function ConsultarPorPedido(ByVal NúmeroDoPedido As Double)

        MySql = "select * from pedidossat where pedido = ?"
        Return Consultar(MySql, NúmeroDoPedido)

    End Function
    Public Function ConsultarPorCFe(ByVal nCFe As Double)

        MySql = "select * from pedidossat where nCFe = ?"
        ' The CF-e number is also bound as a Double.
        Return Consultar(MySql, nCFe)

    End Function
    Public Function ConsultarPorChave(ByVal Chave As String)

        MySql = "select * from pedidossat where chave = ?"
        ' The key is bound as text, exactly as given.
        Return Consultar(MySql, Chave)

    End Function

    ''' <summary>
    ''' First matching row, or Nothing when none matches. "?" markers are bound by position.
    ''' </summary>
    Private Function Consultar(ByVal mysql As String, ByVal ParamArray valores() As Object)
        Dim lista As List(Of Model.PedidosSat) = ConsultarLista(mysql, valores)
        If lista Is Nothing Then Return Nothing
        ' Only the first row is kept. A non-Nothing list always has one, because ConsultarModelos
        ' gives Nothing for no rows.
        Return lista(0)
    End Function
    Private Function ConsultarLista(ByVal mysql As String, ByVal ParamArray valores() As Object) As List(Of Model.PedidosSat)
        ' Uses ConnectionStringSAT, a different connection from the ConnectionString used by the
        ' other lookup classes.
        Return ConsultarModelos(Of Model.PedidosSat)(ConnectionStringSAT, mysql, valores)
    End Function
End Class
End Namespace
