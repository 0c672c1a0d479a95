' Sale record where a_rgm and pedido are Doubles and quantity and value are Decimal.
Namespace Pdv.Model
Public Class Vendas
    Public a_rgm As Double
    Public data As Date
    Public pedido As Double
    Public produto As String
    Public descrição As String
    Public qtde As Decimal
    Public valor As Decimal
End Class
End Namespace
