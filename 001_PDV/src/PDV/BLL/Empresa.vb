Imports System.Data.SqlClient

Namespace Pdv.BLL
    Public Class Empresa

        Dim DAOEmpresa As New DAO.Empresa
        Function ConsultarEmpresaPorCódigo(CodigoDaEmpresa As String)
            Return DAOEmpresa.ConsultarEmpresaPorCódigo(CodigoDaEmpresa)
        End Function

        Function ConsultarEmpresaPorFantasia(fantasia As String)
            Return DAOEmpresa.ConsultarEmpresaPorFantasia(fantasia)
        End Function

        ''' <summary>
        ''' Stores a fixed query in the shared CaixaModulo.MySql, replacing any earlier text, before
        ''' delegating; the query keeps rows whose ativo is 'S' or NULL, so companies with no flag
        ''' count as active.
        ''' </summary>
        Function ConsultarListaDeEmpresas()

            CaixaModulo.MySql = "select * from Empresa where ativo is NULL or ativo ='S' "
            Return DAOEmpresa.ConsultarListaDeEmpresas()
        End Function

    End Class

End Namespace
