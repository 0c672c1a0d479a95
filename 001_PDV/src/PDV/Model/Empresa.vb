' Company settings record of identification and address text plus database connection fields, all
' held as String, so numeric values such as Porta must be parsed before use.
Namespace Pdv.Model
Public Class Empresa
    Public Código As String
    Public m As String
    Public cgc As String
    Public IEstadual As String
    Public Endereço As String
    Public Numero As String
    Public Bairro As String
    Public Cidade As String
    Public Estado As String
    Public Cep As String
    Public Contato As String
    Public Fone As String
    Public Fax As String
    Public EndCobrança As String
    Public EndEntrega As String
    Public Atualiza_Pedido As String
    Public Ibge As String
    Public Fantasia As String
    Public CodMunicipio As String
    Public Regime As String
    Public BancoDeDados As String
    Public NomeDoUsuario As String
    Public Servidor As String
    Public NomeDoBanco As String
    Public Usuario As String
    Public Senha As String
    ''' <summary>
    ''' TipoDataSQL and TipoBcoDados are free text, so any code switching on them must match the
    ''' stored spelling exactly.
    ''' </summary>
    Public TipoDataSQL As String
    Public TipoBcoDados As String
    Public Porta As String

End Class
End Namespace
