Imports System.Data.OleDb
Imports System.Data
Imports Pdv.Model
Namespace Pdv.DAO
Public Class Clientes
    ''' <summary>
    ''' Declared without a return type, so callers get an Object holding a Model.Clientes or
    ''' Nothing. CInt(Val(...)) turns the text into a whole number before binding: "12a" gives 12,
    ''' and text with no leading digits gives 0.
    ''' </summary>
    Public Function consultarClientePorCódigo(ByVal CódigoDoCliente As String)

        MySql = "select * from clientes where CodigoCliente = ?"
        Return Consultar(MySql, CInt(Val(CódigoDoCliente)))

    End Function
    Public Function consultarClientePorNome(ByVal Nome As String)

        ' The name is compared exactly as passed, with no trimming.
        MySql = "select * from clientes where RazaoSocial = ?"
        Return Consultar(MySql, Nome)

    End Function

    ''' <summary>
    ''' First matching row, or Nothing when none matches. "?" markers are bound by position.
    ''' </summary>
    Private Function Consultar(ByVal mysql As String, ByVal ParamArray valores() As Object)
        Dim lista As List(Of Model.Clientes) = ConsultarLista(mysql, valores)
        If lista Is Nothing Then Return Nothing
        ' A list that gets here always has a row at index 0, because ConsultarModelos returns
        ' Nothing rather than an empty list. Any further matches are dropped.
        Return lista(0)
    End Function
    Private Function ConsultarLista(ByVal mysql As String, ByVal ParamArray valores() As Object) As List(Of Model.Clientes)
        Return ConsultarModelos(Of Model.Clientes)(ConnectionString, mysql, valores)
    End Function
End Class
End Namespace
