Imports System.Data.SqlClient

Namespace Pdv.BLL
    Public Class ItensNota

        Dim DAOItensNota As New DAO.ItensNota
        ''' <summary>
        ''' Forwards the note number and tipo together; the DAO receives both unchanged and in that
        ''' order.
        ''' </summary>
        Function ConsultarItensNota(NúmeroDaNota As String, tipo As String)
            Return DAOItensNota.ConsultarItensNota(NúmeroDaNota, tipo)
        End Function
    End Class
End Namespace
