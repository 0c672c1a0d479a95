Imports System.Data.SqlClient

Namespace Pdv.BLL
    Public Class Endereços

        Dim DAOEndereços As New DAO.Endereços
        ''' <summary>
        ''' Both the client code and the second code are passed through, in that order, to the DAO
        ''' lookup.
        ''' </summary>
        Function ConsultarEndereçoPorCódigo(CódigoDoCliente As String, código As String)
            Return DAOEndereços.consultarEndereçoPorCódigo(CódigoDoCliente, código)
        End Function

    End Class
End Namespace
