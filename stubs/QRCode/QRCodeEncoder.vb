' Stand-in for MessagingToolkit.QRCode (no registry serves it): QRCodeEncoder.Encode draws the code with ZXing.Net.
Imports System.Drawing
Imports ZXing
Imports ZXing.QrCode
Namespace MessagingToolkit.QRCode.Codec
Public Class QRCodeEncoder
    ''' <summary>
    ''' Black on white, error correction M, 4 pixels per module, byte mode in UTF-8.
    ''' </summary>
    Public Function Encode(ByVal content As String) As Bitmap
        Dim Opcoes As New QrCodeEncodingOptions With {.ErrorCorrection = ZXing.QrCode.Internal.ErrorCorrectionLevel.M, .CharacterSet = "UTF-8", .Margin = 0, .Width = 1, .Height = 1}
        Dim Matriz = New QRCodeWriter().encode(content, BarcodeFormat.QR_CODE, 0, 0, Opcoes.Hints)
        Dim Escala As Integer = 4
        Dim Imagem As New Bitmap(Matriz.Width * Escala, Matriz.Height * Escala)
        Using g As Graphics = Graphics.FromImage(Imagem)
            g.Clear(Color.White)
            For y As Integer = 0 To Matriz.Height - 1
                For x As Integer = 0 To Matriz.Width - 1
                    If Matriz(x, y) Then g.FillRectangle(Brushes.Black, x * Escala, y * Escala, Escala, Escala)
                Next
            Next
        End Using
        Return Imagem
    End Function
End Class
End Namespace
