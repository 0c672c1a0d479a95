Imports System.Data.OleDb
Imports System.Data
Imports Pdv.Model
Namespace Pdv.DAO
Public Class FormaPagto
    ''' <summary>
    ''' Returns an Object holding a Model.FormaPagto or Nothing. The code is already an Integer, so
    ''' it is bound with no Val conversion.
    ''' </summary>
    Public Function ConsultarFormaPorCódigo(ByVal Código As Integer)

        MySql = "select * from formapagto where CódigoPagto = ?"
        Return Consultar(MySql, Código)

    End Function
    Public Function ConsultarFormaPagtoPorDescrição(ByVal Descrição As String)

        MySql = "select * from formapagto where DescriçãoPagto = ?"
        ' The description must match the stored text exactly, since it is neither trimmed nor
        ' converted.
        Return Consultar(MySql, Descrição)

    End Function

    ''' <summary>
    ''' First matching row, or Nothing when none matches. "?" markers are bound by position.
    ''' </summary>
    Private Function Consultar(ByVal mysql As String, ByVal ParamArray valores() As Object)
        Dim lista As List(Of Model.FormaPagto) = ConsultarLista(mysql, valores)
        If lista Is Nothing Then Return Nothing
        ' Index 0 always exists here, because an empty result comes back from ConsultarModelos as
        ' Nothing.
        Return lista(0)
    End Function
    Private Function ConsultarLista(ByVal mysql As String, ByVal ParamArray valores() As Object) As List(Of Model.FormaPagto)
        Return ConsultarModelos(Of Model.FormaPagto)(ConnectionString, mysql, valores)
    End Function
End Class
End Namespace
