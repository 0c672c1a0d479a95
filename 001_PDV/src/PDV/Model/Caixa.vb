' Holds one cash-register entry as public fields with no logic; amounts are Decimal while
' lancamento is a Double, so mixing them needs an explicit conversion.
Namespace Pdv.Model
Public Class Caixa
    Public lancamento As Double
    Public data As Date
    Public DC As String
    Public Recebimento As String
    Public documento As String
    Public banco As String
    Public agencia As String
    Public vencto As Date
    Public valor As Decimal
    Public pedidos As String
    Public valorRecebido As Decimal
    Public operador As String
    Public Movto As String
    Public Obs As String
    Public Credenciadora As String
    Public Autorização As String
End Class
End Namespace
