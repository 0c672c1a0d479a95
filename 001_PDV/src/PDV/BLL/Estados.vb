Imports System.Data.SqlClient

Namespace Pdv.BLL
    ''' <summary>
    ''' Forwards state lookups, by sigla or by description, to a per-instance DAO.Estados and
    ''' returns the results as Object.
    ''' </summary>
    Public Class Estados

        Dim DAOEstados As New DAO.Estados
        Function ConsultarEstadoPorsigla(SigladoEstado As String)
            Return DAOEstados.ConsultarEstadoPorSigla(SigladoEstado)
        End Function

        Function ConsultarEstadoPorDescrição(NomedoEstado As String)
            Return DAOEstados.ConsultarEstadoPorDescrição(NomedoEstado)
        End Function

    End Class
End Namespace
