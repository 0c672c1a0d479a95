Imports System.Data.OleDb
Imports System.Data
Imports Pdv.Model
Namespace Pdv.DAO
Public Class ItensNota
    ''' <summary>
    ''' Items of the invoice of the given type, in item order, or Nothing when it has none.
    ''' </summary>
    Public Function ConsultarItensNota(ByVal NúmeroDaNota As String, ByVal tipo As String)

        MySql = "select * from itensnota where NúmeroDaNota = ? and tipo = ? order by seq"
        Return ConsultarLista(MySql, NúmeroDaNota, tipo)

    End Function

    ''' <summary>
    ''' First matching row, or Nothing when none matches. "?" markers are bound by position.
    ''' </summary>
    Private Function Consultar(ByVal mysql As String, ByVal ParamArray valores() As Object)
        Dim lista As List(Of Model.ItensNota) = ConsultarLista(mysql, valores)
        If lista Is Nothing Then Return Nothing
        Return lista(0)
    End Function
    Private Function ConsultarLista(ByVal mysql As String, ByVal ParamArray valores() As Object) As List(Of Model.ItensNota)
        Return ConsultarModelos(Of Model.ItensNota)(ConnectionString, mysql, valores)
    End Function
End Class
End Namespace
