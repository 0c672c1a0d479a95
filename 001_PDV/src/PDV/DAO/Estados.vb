Imports System.Data.OleDb
Imports System.Data
Imports Pdv.Model
Namespace Pdv.DAO
Public Class Estados
    ''' <summary>
    ''' Returns an Object holding a Model.Estados or Nothing. Trim drops surrounding spaces first,
    ''' so " ab " and "ab" look up the same row.
    ''' </summary>
    Public Function ConsultarEstadoPorSigla(ByVal Sigla As String)

        MySql = "select * from estados where sigla = ?"
        Return Consultar(MySql, Trim(Sigla))

    End Function
    Public Function ConsultarEstadoPorDescrição(ByVal NomeDoEstado As String)

        MySql = "select * from estados where estado = ?"
        ' The state name is trimmed the same way as the acronym.
        Return Consultar(MySql, Trim(NomeDoEstado))

    End Function

    ''' <summary>
    ''' First matching row, or Nothing when none matches. "?" markers are bound by position.
    ''' </summary>
    Private Function Consultar(ByVal mysql As String, ByVal ParamArray valores() As Object)
        Dim lista As List(Of Model.Estados) = ConsultarLista(mysql, valores)
        If lista Is Nothing Then Return Nothing
        ' ConsultarModelos never returns an empty list, so index 0 exists whenever lista is not
        ' Nothing.
        Return lista(0)
    End Function
    Private Function ConsultarLista(ByVal mysql As String, ByVal ParamArray valores() As Object) As List(Of Model.Estados)
        ' Reads from the main ConnectionString database.
        Return ConsultarModelos(Of Model.Estados)(ConnectionString, mysql, valores)
    End Function
End Class
End Namespace
