' Salesperson record whose Código is a Double beside a text Nome.
Namespace Pdv.Model
Public Class Vendedores
    Public Código As Double
    Public Nome As String
End Class
End Namespace
