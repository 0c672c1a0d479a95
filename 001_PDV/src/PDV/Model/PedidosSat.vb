' SAT order record; Pedido and nCFe are Doubles, so they must be converted before use as whole
' numbers.
Namespace Pdv.Model
Public Class PedidosSat
    Public Pedido As Double
    Public Contador As Integer
    Public Data As Date
    Public Hora As Date
    Public Flag As String
    Public Motivo As String
    Public Chave As String
    Public nCFe As Double
    Public Valor As Decimal
    Public CPF As String
End Class
End Namespace
