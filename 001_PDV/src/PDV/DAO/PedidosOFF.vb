Imports System.Data.OleDb
Imports System.Data
Imports Pdv.Model
Namespace Pdv.DAO
Public Class PedidosOFF
    ''' <summary>
    ''' Same lookups as Pedidos, against the offline database through ConnectionStringOFF.
    ''' </summary>
    Public Function ConsultarPedido(ByVal NúmeroDoPedido As String) As List(Of Model.Pedidos)

        MySql = "select * from pedidos where número = ? order by lançamento"
        Return ConsultarLista(MySql, Val(NúmeroDoPedido))

    End Function
    Public Function ConsultarPedidosPorData(ByVal Data As Date)

        MySql = "select * from pedidos where data = ? and lançamento = 0 order by número"
        Return ConsultarLista(MySql, Data.Date)

    End Function
    ''' <summary>
    ''' Order headers (lançamento 0) of the day.
    ''' </summary>
    Public Function ConsultarPedidosPorDataLançamentoZero(ByVal Data As Date)

        MySql = "select * from pedidos where data = ? and lançamento = 0 order by número"
        Return ConsultarLista(MySql, Data.Date)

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
        Return ConsultarModelos(Of Model.Pedidos)(ConnectionStringOFF, mysql, valores)
    End Function
End Class
End Namespace
