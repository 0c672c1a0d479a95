Imports System.Data.SqlClient

Namespace Pdv.BLL
    Public Class Telefone

        Dim DAOTelefone As New DAO.Telefone
        ''' <summary>
        ''' Forwards the client code unchanged to the DAO's consultarTelefonePorCódigo and returns
        ''' its result as Object.
        ''' </summary>
        Function ConsultarTelefonePorCódigo(CódigoDoCliente As String)
            Return DAOTelefone.consultarTelefonePorCódigo(CódigoDoCliente)
        End Function

    End Class
End Namespace
