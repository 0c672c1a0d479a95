Imports System.Data.SqlClient

Namespace Pdv.BLL
    ''' <summary>
    ''' Delegates both lookups to one DAO.clientes instance per object.
    ''' </summary>
    Public Class Clientes

        Dim DAOClientes As New DAO.clientes
        Function ConsultarClientePorCódigo(CódigoDoCliente As String)
            Return DAOClientes.consultarClientePorCódigo(CódigoDoCliente)
        End Function
        ''' <summary>
        ''' Despite its parameter name, the argument goes to the DAO's by-name lookup, not the
        ''' by-code one.
        ''' </summary>
        Function ConsultarClientePorNome(CódigoDoCliente As String)
            Return DAOClientes.consultarClientePorNome(CódigoDoCliente)
        End Function

    End Class
End Namespace
