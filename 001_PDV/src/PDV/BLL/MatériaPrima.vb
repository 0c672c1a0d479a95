Imports System.Data.SqlClient
Namespace Pdv.BLL
    Public Class MatériaPrima

        Dim DAOMatériaPrima As New DAO.MatériaPrima
        ''' <summary>
        ''' Single lookup forwarded unchanged to DAO.MatériaPrima; its result is returned as Object.
        ''' </summary>
        Function ConsultarMatériaPrimaPorCódigo(CódigoProduto As String)
            Return DAOMatériaPrima.ConsultarMátériaPrimaPorCódigo(CódigoProduto)
        End Function

    End Class
End Namespace
