' Per-state tax record; rates are Decimal except Transporte, a Double, so arithmetic mixing them
' needs a conversion.
Namespace Pdv.Model
Public Class Estados
    Public Sigla As String
    Public Estado As String
    Public Icms As Decimal
    Public atualização As Date
    Public SitTributária As String
    Public AliqInterna As Decimal
    Public FCP As Decimal
    Public Transporte As Double
    Public IEST As String
    Public Margem As Decimal
    Public Protocolo As String
End Class
End Namespace
