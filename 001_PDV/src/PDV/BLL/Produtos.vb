Imports System.Data.SqlClient

Namespace Pdv.BLL
    ''' <summary>
    ''' Forwards each product search to one DAO.Produtos created with the instance, passing
    ''' arguments unchanged and returning results as Object.
    ''' </summary>
    Public Class Produtos
        Dim DAOProdutos As New DAO.Produtos

        Function ConsultarProdutoPorCódigo(CódigoProduto As String)
            Return DAOProdutos.ConsultarProdutoPorCódigo(CódigoProduto)
        End Function
        Function ConsultarProdutoPorDescrição(DescriçãoDoProduto As String)
            Return DAOProdutos.ConsultarProdutoPorDescrição(DescriçãoDoProduto)
        End Function
        Function ConsultarProdutoPorCódigoBarras(CódigoBarras As String)
            Return DAOProdutos.ConsultarProdutoPorCódigoBarras(CódigoBarras)
        End Function

        Function ConsultarProdutoPorReferência(Referência As String)
            Return DAOProdutos.ConsultarProdutoPorReferência(Referência)
        End Function

        ''' <summary>
        ''' Despite the parameter name códigoProduto, this goes to the DAO's atalho lookup, not the
        ''' code lookup.
        ''' </summary>
        Function ConsultarProdutoPoratalho(códigoProduto As String)
            Return DAOProdutos.ConsultarProdutoPorAtalho(códigoProduto)
        End Function

        ''' <summary>
        ''' The only query here with no argument; the DAO method is invoked without parentheses,
        ''' which VB allows.
        ''' </summary>
        Function ConsultarQuantidadeNCM()
            Return DAOProdutos.ConsultarQuantidadeNCM
        End Function

        Function ConsultarProdutosPorNCM(ncm As String)
            Return DAOProdutos.ConsultarProdutosPorNCM(ncm)
        End Function

    End Class
End Namespace
