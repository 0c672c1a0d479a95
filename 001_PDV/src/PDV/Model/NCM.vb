' Wraps a single NCM code held as text.
Namespace Pdv.Model
Public Class NCM
    Public ncm As String
End Class
End Namespace
