' Document-type record made only of four String fields, with no logic.
Namespace Pdv.Model
Public Class Documentos
    Public documento As String
    Public descrição As String
    Public insererecebimento As String
    Public receberpago As String
End Class
End Namespace
