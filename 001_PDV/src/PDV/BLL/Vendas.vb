Imports System.Data.SqlClient

Namespace Pdv.BLL


    ''' <summary>
    ''' Sales queries forwarded to a per-instance DAO.Vendas.
    ''' </summary>
    Public Class Vendas
        Dim DaoVendas As New DAO.Vendas

        Function ConsultarVendaporRGM(RGM As Double)
            Return DaoVendas.consultarVendaPorRGM(RGM)
        End Function

        Function ConsultarVendaPorProduto(produto As String) As Object
            Return DaoVendas.consultarVendaPorProduto(produto)
        End Function

        Function ConsultarListaData(data As Date) As Object
            Return DaoVendas.consultarListaData(data)
        End Function

        ''' <summary>
        ''' Passes caller-built SQL text straight to the DAO's Executar; this class adds nothing to
        ''' it, so the caller decides the query's content.
        ''' </summary>
        Function ExecutarConsulta(Mysql As String) As Object
            Return DaoVendas.Executar(Mysql)
        End Function

    End Class
End Namespace
