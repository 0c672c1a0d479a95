Imports System.Data.SqlClient

Namespace Pdv.BLL
    Public Class Movimento

        Dim DAOMovimento As New DAO.Movimento
        ''' <summary>
        ''' Needs both the document number and a product code, forwarded in that order.
        ''' </summary>
        Function ConsultarMovimentoPorNumDoc(NúmeroDocumento As String, codpro As String)
            Return DAOMovimento.ConsultarMovimentoPorNumDoc(NúmeroDocumento, codpro)
        End Function

        ''' <summary>
        ''' Takes a Date, not text, unlike the document lookup.
        ''' </summary>
        Function ConsultarMovimentoPorData(data As Date)
            Return DAOMovimento.ConsultarMovimentoPorData(data)
        End Function

    End Class

End Namespace
