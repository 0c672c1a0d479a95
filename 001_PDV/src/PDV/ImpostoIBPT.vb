' Plain data holder for one record; every value, including the start and end of its validity, is a
' string, mixing auto-properties and public fields.
Namespace Pdv
Public Class ImpostoIBPT
  Public Property Tipo As String

  Public Property VigenciaInicio As String

  Public Property VigenciaFim As String

  Public Descricao As String

  Public Ex As String

  Public Estadual As String

  Public Importado As String

  Public Nacional As String

  Public Property Chave As String

  Public UF As String

  Public Property Versao As String

  Public Property Fonte As String


End Class
End Namespace
