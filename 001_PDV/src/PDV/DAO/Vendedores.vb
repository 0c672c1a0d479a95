Imports System.Data.OleDb
Imports System.Data
Imports Pdv.Model
Namespace Pdv.DAO
Public Class Vendedores
    Public Function consultarVendedorPorCódigo(ByVal CódigoDoVendedor As String)

        MySql = "select * from vendedores where código = ?"
        Return Consultar(MySql, Val(CódigoDoVendedor))

    End Function
    Public Function consultarVendedorPorNome(ByVal Nome As String)

        MySql = "select * from vendedores where nome = ?"
        Return Consultar(MySql, Nome)

    End Function
    ''' <summary>
    ''' Runs the SQL it is given as it is (the BLL passes the list query).
    ''' </summary>
    Public Function consultarListaVendedor(ByVal mysql As String) As List(Of Model.Vendedores)

        Return ConsultarLista(mysql)

    End Function

    ''' <summary>
    ''' First matching row, or Nothing when none matches. "?" markers are bound by position.
    ''' </summary>
    Private Function Consultar(ByVal mysql As String, ByVal ParamArray valores() As Object)
        Dim lista As List(Of Model.Vendedores) = ConsultarLista(mysql, valores)
        If lista Is Nothing Then Return Nothing
        Return lista(0)
    End Function
    Private Function ConsultarLista(ByVal mysql As String, ByVal ParamArray valores() As Object) As List(Of Model.Vendedores)
        Return ConsultarModelos(Of Model.Vendedores)(ConnectionString, mysql, valores)
    End Function
End Class
End Namespace
