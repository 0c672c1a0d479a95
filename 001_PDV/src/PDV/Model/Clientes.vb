' Client record of plain public fields; Date fields such as nascto, UltCompra and Alteração hold
' Date.MinValue until set, and LimiteCredito starts at zero.
Namespace Pdv.Model
Public Class Clientes
    Public CodigoCliente As Integer
    Public RazaoSocial As String
    Public Pessoa As String
    Public CgcCpf As String
    Public Rg_inscr As String
    Public classificação As String
    Public sexo As String
    Public nascto As Date
    Public anotações As String
    Public Cadastro As Date
    Public Alteração As Date
    Public seguimento As String
    Public Situação As String
    Public Representante As Integer
    Public Sobrenome As String
    Public profissão As String
    Public UltCompra As Date
    Public Email As String
    Public Regiao As String
    Public LimiteCredito As Decimal
    Public correspondência As String
    Public emailNfe As String
    Public suframa As String
    ''' <summary>
    ''' ipisuspenso is the only Boolean here and reads False on a new instance until assigned.
    ''' </summary>
    Public ipisuspenso As Boolean
End Class
End Namespace
