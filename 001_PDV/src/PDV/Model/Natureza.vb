' Holds an operation's code, descriptions, two Decimal base values and many yes/no settings; no
' logic lives here.
Namespace Pdv.Model
Public Class Natureza
    Public Código As String
    Public Descrição As String
    Public EntrSaída As String
    ''' <summary>
    ''' These three settings are Strings, while the later ones are Booleans that start False;
    ''' callers must compare these against the stored text rather than test them as True or False.
    ''' </summary>
    Public IcmsSobreIPI As String
    Public CalcularIPI As String
    Public CalcularIcms As String
    Public BaseCálculoIcms As Decimal
    Public BaseCálculoIPI As Decimal
    Public Mensagem As String
    Public MensagemXX As String
    Public calcularIBPT As Boolean
    Public calcularCofins As Boolean
    Public calcularPis As Boolean
    Public CalcularICMSST As Boolean
    Public PermitirICMS As Boolean
    Public CalcularPartilhaICMS As Boolean
    Public ZonaFranca As Boolean
    Public MensagemDifal As Boolean
    Public NotaRefer As Boolean
    Public VerificarFaturar As Boolean
    Public VerificarFaturado As Boolean
    Public AtualizarNFeNoPedido As Boolean
    Public AtualizarEstoque As Boolean
    Public VerificarClafiscalPro As Boolean
    Public ListarRelatorio As Boolean
    Public SomenteNContribuinte As Boolean

End Class
End Namespace
