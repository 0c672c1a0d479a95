Imports System.Data.SqlClient

Namespace Pdv.BLL
    ''' <summary>
    ''' Each lookup passes its single text argument unchanged to the DAO.Clafiscal instance held in
    ''' the private field and returns that result untyped, as Object.
    ''' </summary>
    Public Class Clafiscal

        Dim DAOClafiscal As New DAO.Clafiscal
        Function ConsultarClafiscalPorCódigo(CódigoClafiscal As String)
            Return DAOClafiscal.ConsultarClafiscalPorCódigo(CódigoClafiscal)
        End Function
        Function ConsultarClafiscalPorDescrição(DescriçãoDaClassificação As String)
            Return DAOClafiscal.ConsultarClafiscalPorDescrição(DescriçãoDaClassificação)
        End Function

    End Class

End Namespace
