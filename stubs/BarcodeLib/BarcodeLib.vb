' Stand-in for BarcodeLib (no registry serves it): Barcode.Encode draws the bars with ZXing.Net.
Imports System.Drawing
Imports ZXing
Imports ZXing.OneD
Namespace BarcodeLib
Public Enum TYPE
    UNSPECIFIED = 0
    CODE128 = 1
    CODE128A = 2
    CODE128B = 3
    CODE128C = 4
End Enum

Public Class Barcode
    ''' <summary>
    ''' Code 128 image of the data, 300 x 80 pixels in the given colours. CODE128C needs an even
    ''' number of digits and CODE128B keeps to set B; the others let the encoder pick the sets.
    ''' </summary>
    Public Function Encode(ByVal iType As TYPE, ByVal StringToEncode As String, ByVal ForeColor As Color, ByVal BackColor As Color) As Image
        Dim Opcoes As New Code128EncodingOptions With {.Width = 300, .Height = 80, .Margin = 0, .PureBarcode = True}
        If iType = TYPE.CODE128C AndAlso (StringToEncode.Length Mod 2 <> 0 OrElse Not StringToEncode.All(AddressOf Char.IsDigit)) Then
            Throw New ArgumentException("CODE128C: informe um número par de dígitos.")
        End If
        If iType = TYPE.CODE128B Then Opcoes.ForceCodesetB = True
        Dim Escritor As New BarcodeWriter With {.Format = BarcodeFormat.CODE_128, .Options = Opcoes}
        Escritor.Renderer = New Rendering.BitmapRenderer With {.Foreground = ForeColor, .Background = BackColor}
        Return Escritor.Write(StringToEncode)
    End Function
End Class
End Namespace
