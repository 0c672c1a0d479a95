Imports System.Data.SqlClient

Namespace Pdv.BLL
    ''' <summary>
    ''' Same by-date lookup as Movimento but against DAO.MovimentoOFF; the document lookup here
    ''' needs only the document, with no product code.
    ''' </summary>
    Public Class MovimentoOFF

        Dim DAOMovimentoOFF As New DAO.MovimentoOFF
        Function ConsultarMovimentoPorData(data As Date)
            Return DAOMovimentoOFF.ConsultarMovimentoPorData(data)
        End Function

        Function ConsultarMovimentoPorNumDoc(documento As String)
            Return DAOMovimentoOFF.ConsultarMovimentoPorNumDoc(documento)
        End Function

    End Class

End Namespace
