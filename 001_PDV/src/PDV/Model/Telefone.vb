' Phone entry tied to a client code, with its own Codigo and text fields.
Namespace Pdv.Model
Public Class Telefone
    Public CodCli As Integer
    Public Codigo As Integer
    Public Descricao As String
    Public Telefone As String
    Public Contato As String
    Public Ramal As String
End Class
End Namespace
