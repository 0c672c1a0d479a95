' Links a product code to a raw-material code with a Decimal quantity.
Namespace Pdv.Model
Public Class MatériaPrima
    Public Codpro As String
    Public MatPrima As String
    Public Qte As Decimal
End Class
End Namespace
