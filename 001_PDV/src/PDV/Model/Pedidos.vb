' Order record carrying the product, customer, seller, prices, tax values, delivery dimensions,
' billing quantities and cancellation state for one número and lançamento pair.
Namespace Pdv.Model
Public Class Pedidos
    Public número As Integer
    Public lançamento As Integer
    Public produto As String
    Public referência As String
    Public cliente As Integer
    Public vendedor As Integer
    Public qte As Decimal
    Public valor As Decimal
    Public desconto As Decimal
    Public acrescimo As Decimal
    Public custo As Decimal
    Public data As Date
    Public Pagto As Integer
    Public Operação As Integer
    ''' <summary>
    ''' status and StatusPedido are separate String fields, so setting one does not change the
    ''' other.
    ''' </summary>
    Public status As String
    Public hora As Date
    Public nome As String
    Public Transporte As Integer
    Public Condição As Integer
    Public obs As String
    Public SeuPedido As String
    Public flag As String
    Public cupom As Boolean
    Public PerIcms As Decimal
    Public ValIcms As Decimal
    Public PerIpi As Decimal
    Public ValIpi As Decimal
    Public DatadeEntrega As Date
    Public comissao As Decimal
    Public tabela As String
    Public ComissRepres As Decimal
    Public TipoPedido As String
    Public StatusPedido As String
    Public NumNota As String
    Public Representante As Integer
    Public Volume As String
    Public Descrição As String
    Public Descrição2 As String
    ''' <summary>
    ''' Faturar, Faturado and Pendente are independent Decimal fields; nothing here keeps Pendente
    ''' equal to Faturar minus Faturado, so callers must update them together.
    ''' </summary>
    Public Faturar As Decimal
    Public Faturado As Decimal
    Public Pendente As Decimal
    Public localização As String
    Public PesoBruto As Decimal
    Public DadosEntrega As String
    Public PesoProduto As Decimal
    Public VolumeAltura As Decimal
    Public VolumeLargura As Decimal
    Public VolumeProfundidade As Decimal
    Public PesoEmbalagem As Decimal
    Public VolumeTotal As Decimal
    Public DataRecebida As Date
    Public DataRecebidaPor As String
    Public DataRecebidaDoc As String
    Public NotaFiscal As String
    ''' <summary>
    ''' Emissão is a String rather than a Date, unlike data and DatadeEntrega, so it needs parsing
    ''' before any date arithmetic.
    ''' </summary>
    Public Emissão As String
    Public Orçamento As String
    ''' <summary>
    ''' Cancelado starts False and DataCancelado holds Date.MinValue until a cancellation is
    ''' recorded.
    ''' </summary>
    Public Cancelado As Boolean
    Public DataCancelado As Date
    Public faltas As Decimal
    Public Comanda As String
    Public Chave As String
End Class
End Namespace
