' Stand-in for ACBrMonitor's DANFE / CF-e extract reports: drawn with System.Drawing, printed or saved as PDF.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Text
Imports ZXing

''' <summary>
''' A receipt-width document (80 mm): text lines, left/right pairs and images (Code 128 bar code,
''' QR code). The same drawing goes to a printer through PrintDocument or into a one-page PDF.
''' </summary>
Public Class Documento
    Private Const Largura As Single = 216 ' points inside the 80 mm paper
    Private Const Margem As Single = 5
    Private Shared ReadOnly Fonte As New Font(FontFamily.GenericMonospace, 7.2F, GraphicsUnit.Pixel)
    Private Shared ReadOnly Negrita As New Font(FontFamily.GenericMonospace, 7.2F, FontStyle.Bold, GraphicsUnit.Pixel)
    Private Shared ReadOnly FontePt As New Font(FontFamily.GenericMonospace, 7.2F, GraphicsUnit.Point)
    Private Shared ReadOnly NegritaPt As New Font(FontFamily.GenericMonospace, 7.2F, FontStyle.Bold, GraphicsUnit.Point)
    Private Const Colunas As Integer = 48
    Private ReadOnly Itens As New List(Of Object())

    Public Sub Texto(ByVal t As String, Optional ByVal Centro As Boolean = False, Optional ByVal Negrito As Boolean = False)
        For Each Parte In Quebrar(If(t, ""))
            Itens.Add({If(Centro, Parte.PadLeft((Colunas + Parte.Length) \ 2), Parte), Negrito})
        Next
    End Sub

    Public Sub Par(ByVal Esquerda As String, ByVal Direita As String, Optional ByVal Negrito As Boolean = False)
        Dim e = If(Esquerda, "")
        If e.Length + Direita.Length + 1 > Colunas Then
            Texto(e)
            e = ""
        End If
        Itens.Add({e & Direita.PadLeft(Colunas - e.Length), Negrito})
    End Sub

    Public Sub Traco()
        Itens.Add({New String("-"c, Colunas), False})
    End Sub

    Public Sub CodigoDeBarras(ByVal Conteudo As String)
        Itens.Add({Gerar(BarcodeFormat.CODE_128, Conteudo, 600, 60), New SizeF(Largura, 30)})
    End Sub

    Public Sub QRCode(ByVal Conteudo As String)
        Itens.Add({Gerar(BarcodeFormat.QR_CODE, Conteudo, 300, 300), New SizeF(110, 110)})
    End Sub

    Private Shared Function Gerar(ByVal Formato As BarcodeFormat, ByVal Conteudo As String, ByVal w As Integer, ByVal h As Integer) As Bitmap
        Dim Escritor As New BarcodeWriter With {.Format = Formato}
        Escritor.Options = New Common.EncodingOptions With {.Width = w, .Height = h, .Margin = 0, .PureBarcode = True}
        Return Escritor.Write(Conteudo)
    End Function

    Private Shared Iterator Function Quebrar(ByVal t As String) As IEnumerable(Of String)
        If t = "" Then
            Yield ""
            Return
        End If
        While t.Length > Colunas
            Dim c = t.LastIndexOf(" "c, Colunas)
            If c <= 0 Then c = Colunas
            Yield t.Substring(0, c).TrimEnd()
            t = t.Substring(c).TrimStart()
        End While
        Yield t
    End Function

    Private Shared Function Altura(ByVal Item As Object()) As Single
        If TypeOf Item(0) Is String Then Return Fonte.Size * 1.25F
        Return CType(Item(1), SizeF).Height + 4
    End Function

    Public ReadOnly Property AlturaTotal As Single
        Get
            Return Itens.Sum(Function(i) Altura(i)) + 2 * Margem
        End Get
    End Property

    ''' <summary>Draws items from Inicio on, in points (Escala pixels a point on a picture; 0 on a printer's page), until Limite; returns the next item.</summary>
    Private Function Desenhar(ByVal g As Graphics, ByVal Escala As Single, ByVal x As Single, ByVal y As Single, ByVal Inicio As Integer, ByVal Limite As Single) As Integer
        If Escala = 0 Then
            g.PageUnit = GraphicsUnit.Point
        Else
            g.PageUnit = GraphicsUnit.Pixel
            g.ScaleTransform(Escala, Escala)
        End If
        g.InterpolationMode = InterpolationMode.NearestNeighbor
        For i = Inicio To Itens.Count - 1
            Dim Item = Itens(i)
            If y + Altura(Item) > Limite AndAlso i > Inicio Then Return i
            If TypeOf Item(0) Is String Then
                g.DrawString(CStr(Item(0)), If(Escala = 0, If(CBool(Item(1)), NegritaPt, FontePt), If(CBool(Item(1)), Negrita, Fonte)), Brushes.Black, x, y)
            Else
                Dim s = CType(Item(1), SizeF)
                g.DrawImage(CType(Item(0), Bitmap), x + (Largura - s.Width) / 2, y + 2, s.Width, s.Height)
            End If
            y += Altura(Item)
        Next
        Return Itens.Count
    End Function

    ''' <summary>Prints on the printer named (or the default one): Vias copies.</summary>
    Public Sub Imprimir(ByVal Impressora As String, ByVal Vias As Integer, ByVal Titulo As String)
        Dim Instaladas = PrinterSettings.InstalledPrinters.Cast(Of String)().ToList()
        If Instaladas.Count = 0 Then Throw New InvalidOperationException("Nenhuma impressora instalada.")
        Using pd As New PrintDocument
            pd.DocumentName = Titulo
            If Impressora <> "" AndAlso Instaladas.Contains(Impressora) Then pd.PrinterSettings.PrinterName = Impressora
            pd.PrinterSettings.Copies = CShort(Math.Max(1, Vias))
            pd.PrintController = New StandardPrintController()
            Dim Proximo = 0
            AddHandler pd.PrintPage, Sub(s, e)
                                         Dim Topo = e.MarginBounds.Top * 0.72F
                                         Proximo = Desenhar(e.Graphics, 0, e.MarginBounds.Left * 0.72F, Topo, Proximo, e.MarginBounds.Bottom * 0.72F)
                                         e.HasMorePages = Proximo < Itens.Count
                                     End Sub
            pd.Print()
        End Using
    End Sub

    ''' <summary>Saves the document as a one-page PDF holding its picture (JPEG, 3 pixels a point).</summary>
    Public Sub SalvarPdf(ByVal Arquivo As String)
        ' The PDF holds only a JPEG picture of the receipt, so its text cannot be selected or
        ' searched, unlike the PDFs that ACBrMonitor's reports write.
        Dim Alt = AlturaTotal
        Dim Jpeg As Byte()
        Using bmp As New Bitmap(CInt((Largura + 2 * Margem) * 3), CInt(Alt * 3))
            bmp.SetResolution(216, 216)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.TextRenderingHint = Text.TextRenderingHint.AntiAlias
                Desenhar(g, 3, Margem, Margem, 0, Single.MaxValue)
            End Using
            Using ms As New MemoryStream
                bmp.Save(ms, ImageFormat.Jpeg)
                Jpeg = ms.ToArray()
            End Using
            EscreverPdf(Arquivo, Jpeg, bmp.Width, bmp.Height, Largura + 2 * Margem, Alt)
        End Using
    End Sub

    Private Shared Sub EscreverPdf(ByVal Arquivo As String, ByVal Jpeg As Byte(), ByVal px As Integer, ByVal py As Integer, ByVal w As Single, ByVal h As Single)
        Dim Inv = CultureInfo.InvariantCulture
        Dim Conteudo = String.Format(Inv, "q {0:0.##} 0 0 {1:0.##} 0 0 cm /Im0 Do Q", w, h)
        Dim Objetos = {
            "<< /Type /Catalog /Pages 2 0 R >>",
            "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            String.Format(Inv, "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 {0:0.##} {1:0.##}] /Resources << /XObject << /Im0 4 0 R >> >> /Contents 5 0 R >>", w, h),
            String.Format(Inv, "<< /Type /XObject /Subtype /Image /Width {0} /Height {1} /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length {2} >>", px, py, Jpeg.Length),
            "<< /Length " & Conteudo.Length & " >>"}
        Directory.CreateDirectory(Path.GetDirectoryName(Arquivo))
        Using f As New FileStream(Arquivo, FileMode.Create), w1 As New BinaryWriter(f)
            Dim Escrever = Sub(t As String) w1.Write(Encoding.ASCII.GetBytes(t))
            Dim Posicoes As New List(Of Long)
            Escrever("%PDF-1.4" & vbLf)
            For i = 0 To Objetos.Length - 1
                Posicoes.Add(f.Position)
                Escrever((i + 1) & " 0 obj" & vbLf & Objetos(i) & vbLf)
                If i = 3 Then
                    Escrever("stream" & vbLf) : w1.Write(Jpeg) : Escrever(vbLf & "endstream" & vbLf)
                ElseIf i = 4 Then
                    Escrever("stream" & vbLf & Conteudo & vbLf & "endstream" & vbLf)
                End If
                Escrever("endobj" & vbLf)
            Next
            Dim Xref = f.Position
            Escrever("xref" & vbLf & "0 " & (Objetos.Length + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each p In Posicoes
                Escrever(p.ToString("0000000000") & " 00000 n " & vbLf)
            Next
            Escrever("trailer" & vbLf & "<< /Size " & (Objetos.Length + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & Xref & vbLf & "%%EOF" & vbLf)
        End Using
    End Sub
End Class
