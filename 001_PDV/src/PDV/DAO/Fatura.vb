Imports System.Data.OleDb
Imports System.Data
Imports Pdv.Model
Namespace Pdv.DAO
Public Class Fatura
    ''' <summary>
    ''' Returns an Object holding a Model.Fatura or Nothing. The invoice number is bound as text,
    ''' unconverted.
    ''' </summary>
    Public Function consultarFaturaPorNúmero(ByVal NúmeroDaFatura As String)

        MySql = "select * from fatura where Número = ?"
        Return Consultar(MySql, NúmeroDaFatura)

    End Function
    Public Function consultarFaturaPorPedido(ByVal NumPedido As Double)

        MySql = "select * from fatura where Pedido = ?"
        ' The order number arrives as a Double and is bound as a number, unlike the text key
        ' above.
        Return Consultar(MySql, NumPedido)

    End Function

    ''' <summary>
    ''' First matching row, or Nothing when none matches. "?" markers are bound by position.
    ''' </summary>
    Private Function Consultar(ByVal mysql As String, ByVal ParamArray valores() As Object)
        Dim lista As List(Of Model.Fatura) = ConsultarLista(mysql, valores)
        If lista Is Nothing Then Return Nothing
        ' ConsultarModelos returns Nothing for no rows, so a list here has index 0. Only the first
        ' of several matches is used.
        Return lista(0)
    End Function
    Private Function ConsultarLista(ByVal mysql As String, ByVal ParamArray valores() As Object) As List(Of Model.Fatura)
        Return ConsultarModelos(Of Model.Fatura)(ConnectionString, mysql, valores)
    End Function
End Class
End Namespace
