Imports System.Data.SqlClient

Namespace Pdv.BLL
    ''' <summary>
    ''' Forwards invoice lookups to a per-instance DAO.Fatura; results come back untyped.
    ''' </summary>
    Public Class Fatura

        Dim DAOFaturas As New DAO.Fatura
        Function ConsultarFaturaPorNúmero(NúmeroDaFatura As String)
            Return DAOFaturas.consultarFaturaPorNúmero(NúmeroDaFatura)
        End Function

        ''' <summary>
        ''' The order number is a Double here, while the invoice number above is text.
        ''' </summary>
        Function ConsultarFaturaPorPedido(NumPedido As Double)
            Return DAOFaturas.consultarFaturaPorPedido(NumPedido)
        End Function

    End Class
End Namespace
