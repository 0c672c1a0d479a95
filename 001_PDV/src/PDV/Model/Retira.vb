' Record of a product quantity tied to a cliente and pedido; cliente is a Double while vendedor is
' Integer, and pagto stays at Date.MinValue until set.
Namespace Pdv.Model
Public Class Retira
    Public cliente As Double
    Public pedido As String
    Public produto As String
    Public lançamento As Integer
    Public referência As String
    Public qte As Decimal
    Public data As Date
    Public hora As Date
    Public valor As Decimal
    Public vendedor As Integer
    Public flag As String
    Public desconto As Decimal
    Public acrescimo As Decimal
    Public pagto As Date
End Class
End Namespace
