' Stock movement record made of public fields, with no logic.
Namespace Pdv.Model
Public Class Movimento
    Public CodPro As String
    Public Data As Date
    Public lançamento As Integer
    Public referência As String
    Public tipo As String
    Public CliFor As Integer
    Public NumDoc As String
    ''' <summary>
    ''' qte is a Double while qteAnterior is Decimal, so comparing or subtracting them requires
    ''' converting one side.
    ''' </summary>
    Public qte As Double
    Public Custo As Decimal
    Public ValUnitário As Decimal
    Public desconto As Decimal
    Public acrescimo As Decimal
    Public atualizado As String


    Public vendedor As Integer
    Public Hora As Date
    Public qteAnterior As Decimal
    Public cliente As String

End Class
End Namespace
