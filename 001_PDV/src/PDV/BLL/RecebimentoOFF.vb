Imports System.Data.SqlClient

Namespace Pdv.BLL

    ''' <summary>
    ''' Routes title lookups to DAO.RecebimentoOFF: by emissão as a Date, or by document text, each
    ''' passed unchanged.
    ''' </summary>
    Public Class RecebimentoOFF

        Dim DAORecebimentoOFF As New DAO.RecebimentoOFF
        Function ConsultarTítuloPorEmissao(emissão As Date)
            Return DAORecebimentoOFF.ConsultarTituloPorEmissão(emissão)
        End Function
        Function ConsultarTítuloPorDocumento(documento As String)
            Return DAORecebimentoOFF.ConsultarTituloPorDocumento(documento)
        End Function

    End Class

End Namespace
