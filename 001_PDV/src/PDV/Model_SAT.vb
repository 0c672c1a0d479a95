Namespace Pdv
''' <summary>
''' Product as the CF-e builders read it: the stock columns under the names of the SAT layout.
''' </summary>
Public Class Model_Produtos
    Public Codigo As String
    Public Descricao As String
    Public NCM As String
    Public cfop As String
    Public Unidade As String
    Public CEST As String
    Public SitTributária As String
    Public Tributo As Decimal
    Public TributoST As Decimal
    Public Icms As Decimal
End Class

''' <summary>
''' Header of an order (the pedidos row with lançamento 0): client, observation and total.
''' </summary>
Public Class Model_PedidoTotais
    Public cliente As String
    Public obs As String
    Public valor As Decimal
End Class

End Namespace
