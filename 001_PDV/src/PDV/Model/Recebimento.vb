' Receivable title record with amounts, due and payment dates, discount validity and commission
' values as public fields.
Namespace Pdv.Model
Public Class Recebimento
    Public NumeroTitulo As String
    Public IdCliente As Integer
    Public Tipo As Integer
    Public Emissao As Date
    Public Valor As Decimal
    Public Vencimento As Date
    ''' <summary>
    ''' Pagamento and ValorPago hold Date.MinValue and zero until a payment is recorded.
    ''' </summary>
    Public Pagamento As Date
    Public ValorPago As Decimal
    Public Desconto As Decimal
    Public ValidadeDesconto As Date
    Public Acrescimo As Decimal
    Public Obs As String
    Public banco As String
    Public Agencia As String
    Public conta As String
    Public NumBanco As String
    Public NumOrigem As String
    Public flag As String
    Public CCusto As String
    ''' <summary>
    ''' Contábil and contabil are distinct fields because the accent makes the names differ, so
    ''' writing one leaves the other unchanged.
    ''' </summary>
    Public Contábil As String
    Public comissRepres As Decimal
    Public comissVend As Decimal
    Public bordero As String
    Public vendedor As Integer
    Public CodRepres As Integer
    Public contabil As String
    Public notafiscal As String
    Public parcela As String
    Public codbarras As String
    Public custo As Decimal
    Public boleto As String
End Class
End Namespace
