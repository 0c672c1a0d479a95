' Address record tied to a client code (CodCli) with its own Codigo; CEP and Numero stay text, so
' leading zeros are kept.
Namespace Pdv.Model
Public Class Endereços
    Public CodCli As Integer
    Public Codigo As Integer
    Public Descricao As String
    Public Rua As String
    Public Numero As String
    Public Complemento As String
    Public Bairro As String
    Public Cidade As String
    Public CEP As String
    Public Estado As String
    Public CodMunicípio As String

End Class
End Namespace
