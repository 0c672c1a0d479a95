Imports System.Data.SqlClient

Namespace Pdv.BLL
    Public Class FormaPagto

        Dim DAOFormaPagto As New DAO.FormaPagto
        Function ConsultarFormaPagtoPorCódigo(código As Integer)
            Return DAOFormaPagto.ConsultarFormaPorCódigo(código)
        End Function

        ''' <summary>
        ''' Despite its name, this searches payment forms, not transport: Nome is passed to the
        ''' DAO's ConsultarFormaPagtoPorDescrição.
        ''' </summary>
        Function ConsultarTransportePorNome(Nome As String)
            Return DAOFormaPagto.ConsultarFormaPagtoPorDescrição(Nome)
        End Function

    End Class
End Namespace
