Imports System.Data.SqlClient

Namespace Pdv.BLL

    ''' <summary>
    ''' Thin wrapper that forwards each lookup, argument unchanged, to its own DAO.CaixaOFF instance
    ''' and returns the DAO result as Object.
    ''' </summary>
    Public Class CaixaOFF

        Dim DAOCaixaOFF As New DAO.CaixaOFF
        Function ConsultarcaixaPorData(data As String)
            Return DAOCaixaOFF.ConsultarCaixaPorData(data)
        End Function

        Function ConsultarcaixaPorDocumento(documento As String)
            Return DAOCaixaOFF.ConsultarCaixaPorDocumento(documento)
        End Function

    End Class

End Namespace
