' Fiscal classification record with a Codigo, a Descricao, Ipi and Iva rates, then one Decimal per
' Brazilian state code; code that picks a rate by state has to select the matching field itself.
Namespace Pdv.Model
Public Class Clafiscal
    Public Codigo As String
    Public Descricao As String
    Public Ipi As Decimal
    Public Iva As Decimal
    Public AP As Decimal
    Public BA As Decimal
    Public CE As Decimal
    Public DF As Decimal
    Public ES As Decimal
    Public GO As Decimal
    Public MA As Decimal
    Public MG As Decimal
    Public MS As Decimal
    Public MT As Decimal
    Public PA As Decimal
    Public PB As Decimal
    Public PE As Decimal
    Public PI As Decimal
    Public PR As Decimal
    Public RJ As Decimal
    Public RN As Decimal
    Public RO As Decimal
    Public RR As Decimal
    Public RS As Decimal
    Public SC As Decimal
    Public SE As Decimal
    Public SP As Decimal
    ''' <summary>
    ''' TO is bracketed because To is a Visual Basic keyword.
    ''' </summary>
    Public [TO] As Decimal
    Public AC As Decimal
    Public AL As Decimal
    Public AM As Decimal
End Class
End Namespace
