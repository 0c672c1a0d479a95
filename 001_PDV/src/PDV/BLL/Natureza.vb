Imports System.Data.SqlClient

Namespace Pdv.BLL
    ''' <summary>
    ''' Both lookups forward their one text argument unchanged to a DAO.Natureza created with each
    ''' instance, returning its result as Object.
    ''' </summary>
    Public Class Natureza

        Dim DAONatureza As New DAO.Natureza
        Function ConsultarNaturezaPorCódigo(CódigoDaNatureza As String)
            Return DAONatureza.ConsultarNaturezaPorCódigo(CódigoDaNatureza)
        End Function

        Function ConsultarNaturezaPorDescrição(DescriçãoDaNatureza As String)
            Return DAONatureza.ConsultarNaturezaPorDescrição(DescriçãoDaNatureza)
        End Function

    End Class
End Namespace
