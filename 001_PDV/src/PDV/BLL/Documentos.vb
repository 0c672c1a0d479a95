Imports System.Data.SqlClient

Namespace Pdv.BLL

    ''' <summary>
    ''' Wrapper over DAO.Documentos that returns the DAO's results untyped.
    ''' </summary>
    Public Class documentos

        Dim DAOdocumentos As New DAO.Documentos

        Function Consultardocumentopornome(nome As String)
            Return DAOdocumentos.ConsultarDocumentosPorNome(nome)
        End Function


        ''' <summary>
        ''' Takes no filter and calls the DAO's parameterless ConsultarDocumentos.
        ''' </summary>
        Function Consultardocumentos()
            Return DAOdocumentos.ConsultarDocumentos
        End Function


    End Class

End Namespace
