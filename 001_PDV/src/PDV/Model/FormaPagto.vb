' Payment-method record with an integer code, a description, a Decimal amount and two text fields.
Namespace Pdv.Model
Public Class FormaPagto
    Public CódigoPagto As Integer
    Public DescriçãoPagto As String
    Public valor As Decimal
    Public Cupom As String
    Public tipo As String
End Class
End Namespace
