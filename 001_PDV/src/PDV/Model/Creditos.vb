' Credit movement record that pairs a credit amount with saldo and SaldoAnterior, all Decimal,
' plus two dates.
Namespace Pdv.Model
Public Class Creditos
    Public lançamento As Integer
    Public transaction_id As String
    Public a_id As Integer
    Public user_id As Integer
    Public a_rgm As Integer
    Public data As Date
    Public credito As Decimal
    Public saldo As Decimal
    Public datamov As Date
    Public SaldoAnterior As Decimal
End Class
End Namespace
