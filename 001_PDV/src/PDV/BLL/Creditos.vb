Imports System.Data.SqlClient

Namespace Pdv.BLL


    Public Class Creditos
        ''' <summary>
        ''' Created with each Creditos object; both methods use it.
        ''' </summary>
        Dim DaoCreditos As New DAO.Creditos

        Function consultarCreditoPorRGM(RGM As Double)
            Return DaoCreditos.consultarCreditoPorRGM(RGM)
        End Function

        ''' <summary>
        ''' Forwards RGM and Saldo, in that order, to the DAO and returns whatever it reports, as
        ''' Object.
        ''' </summary>
        Function AtualizarSaldoPorRGM(RGM As Double, Saldo As Decimal)
            Return DaoCreditos.AtualizarSaldoPorRGM(RGM, Saldo)
        End Function


    End Class
End Namespace
