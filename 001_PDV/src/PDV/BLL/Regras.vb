Imports System.Data.SqlClient

Namespace Pdv.BLL
    Public Class Regras

        Dim DAORegras As New DAO.Regras
        ''' <summary>
        ''' Natureza, Pessoa and cst are all needed and go to the DAO's ConsultarRegraPorNatureza in
        ''' that order.
        ''' </summary>
        Function ConsultarRegrasPorNatureza(Natureza As String, Pessoa As String, cst As String)
            Return DAORegras.ConsultarRegraPorNatureza(Natureza, Pessoa, cst)
        End Function

    End Class

End Namespace
