Imports System.Data.SqlClient

Namespace Pdv.BLL

    Public Class vendedores
        Dim DAOvendedores As New DAO.Vendedores

        Function ConsultarvendedorPorCódigo(CódigoDousuario As String)
            Return DAOvendedores.consultarVendedorPorCódigo(CódigoDousuario)
        End Function
        Function ConsultarvendedorPornome(nome As String)
            Return DAOvendedores.consultarVendedorPorNome(nome)
        End Function

        ''' <summary>
        ''' Writes a fixed query listing all vendedores into the shared CaixaModulo.MySql, then
        ''' passes that same module value to the DAO, and returns a typed List(Of Model.Vendedores).
        ''' </summary>
        Function consultarListaVendedor(TEXTO As String) As List(Of Model.Vendedores)

            CaixaModulo.MySql = "select * from vendedores  "

            Return DAOvendedores.consultarListaVendedor(CaixaModulo.MySql)

        End Function

    End Class
End Namespace
