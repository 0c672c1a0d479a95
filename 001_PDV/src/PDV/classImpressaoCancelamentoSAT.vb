' Prints a cancellation extract for a SAT electronic fiscal receipt and shows it in a maximized
' print preview. ParametrosImpressao stores the order number, the pipe-split cancellation
' response, the consumer CPF/CNPJ and the key of the cancelled receipt in fields, then opens the
' preview. Opening the preview raises the print events. BeginPrint is handled by Cabecalho_Print,
' which loads the company header into fields. PrintPage is handled by Corpo_PrintPage, which draws
' everything on one page. The lower half comes from the cancelled receipt's saved XML, and the
' upper half from PIPES. The fields must be set before the preview starts, because the handlers
' read them.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports MessagingToolkit.QRCode.Codec
Imports System.Xml
Imports System.Xml.Linq
Imports BarcodeLib

Namespace Pdv
''' <summary>
''' Holds per-print state in fields. One instance can print again, but each call to
''' ParametrosImpressao overwrites the previous values.
''' </summary>
Public Class classImpressaoCancelamentoSAT
    Private NumPedido As String
    Private CpfCnpjConsumidor As String
    Private ChaveCFeCancelar As String
    ''' <summary>
    ''' Fields of the SAT cancellation response. Corpo_PrintPage reads indexes 7 to 11, so the array
    ''' needs at least 12 elements or an index error is raised.
    ''' </summary>
    Private PIPES() As String
    Private LinhasPorPagina As Single = 0
    Private LinhaAtual As Integer = 0
    ''' <summary>
    ''' Three layouts for DrawString: Centralizado treats the x coordinate as the text's centre,
    ''' CresceDireita grows text rightward from x, and CresceEsquerda ends text at x.
    ''' </summary>
    Private Centralizado As New System.Drawing.StringFormat(System.Drawing.StringFormat.GenericDefault)
    Private CresceDireita As New System.Drawing.StringFormat(System.Drawing.StringFormat.GenericDefault)
    Private CresceEsquerda As New System.Drawing.StringFormat(System.Drawing.StringFormat.GenericDefault)
    Private CanetaDaImpressora As New Pen(System.Drawing.Color.Black, 1)
    Private FonteCupom As Font
    Private FonteCupomNegrito As Font
    Private FonteNormalNegrito2 As Font
    Private FonteCupomTitulo As Font
    Private FonteCupomTituloNegrito As Font
    Private FonteCupomGrande As Font
    Private FonteCupomGrandeNegrito As Font
    Private FonteRodape As Font
    Private FonteNormal As Font
    Private FonteNormalNegrito As Font
    Public b As New BarcodeLib.Barcode
    Public CBarras As Bitmap
    Public CBarras2 As Bitmap
    Public tipo As New BarcodeLib.TYPE
    '================================================================================
    Private LinhaPontilhada As String = "----------------------------------------------"
    '================================================================================
    Private eFantasia As String
    Private eEndereco As String
    Private eCNPJ As String
    Private eIE As String
    ''' <summary>
    ''' Read from the INI once, when the object is built, rather than on each print. Corpo_PrintPage
    ''' turns a Nothing value into an empty string before drawing.
    ''' </summary>
    Private eIM As String = Fu_le_Meuini("SAT", "InscricaoMunicipal", 20)


    ''' <summary>
    ''' Sets the alignments and creates the fonts reused by every page drawn by this instance.
    ''' </summary>
    Sub New()
        Centralizado.Alignment = StringAlignment.Center
        CresceDireita.Alignment = StringAlignment.Near
        CresceEsquerda.Alignment = StringAlignment.Far

        FonteRodape = New Font("Arial", 5)
        FonteNormal = New Font("Arial", 7)
        FonteNormalNegrito = New Font("arial", 6.5, FontStyle.Bold)
        FonteNormalNegrito2 = New Font("Courier new", 9, FontStyle.Bold)
        FonteCupom = New Font("Courier new", 7)
        FonteCupomNegrito = New Font("Courier new", 7, FontStyle.Bold)
        FonteCupomTitulo = New Font("Courier New", 10)
        FonteCupomTituloNegrito = New Font("Courier New", 10, FontStyle.Bold)
        FonteCupomGrande = New Font("Arial Black", 10)
        FonteCupomGrandeNegrito = New Font("Arial Black", 10, FontStyle.Bold)
    End Sub

    Public Sub ParametrosImpressao(ByVal _NumPedido As String, ByVal _Pipes() As String, ByVal _CpfCnpj As String, ByVal _ChaveCFeCancelar As String)
        NumPedido = _NumPedido
        PIPES = _Pipes
        CpfCnpjConsumidor = _CpfCnpj
        ChaveCFeCancelar = _ChaveCFeCancelar

        ' A document of 11 characters is laid out as a CPF and one of 14 as a CNPJ, for example
        ' 12345678901 becomes 123.456.789-01 and 12345678000195 becomes 12.345.678/0001-95. Any
        ' other length blanks it, which also drops it from the QR text later.
        If Len(CpfCnpjConsumidor) = "11" Then
            CpfCnpjConsumidor = Mid(_CpfCnpj, 1, 3) & "." & Mid(_CpfCnpj, 4, 3) & "." & Mid(_CpfCnpj, 7, 3) & "-" & Mid(_CpfCnpj, 10, 2)
        ElseIf Len(CpfCnpjConsumidor) = "14" Then
            CpfCnpjConsumidor = Mid(_CpfCnpj, 1, 2) & "." & Mid(_CpfCnpj, 3, 3) & "." & Mid(_CpfCnpj, 6, 3) & "/" & Mid(_CpfCnpj, 9, 4) & "-" & Mid(_CpfCnpj, 12, 2)
        Else
            CpfCnpjConsumidor = ""
        End If

        Dim doc As New PrintDocument

        ' When the INI names a printer it is used; otherwise the PrintDocument keeps the system
        ' default printer.
        If Fu_le_Meuini("SAT", "ImpPadraoSAT", 100) <> "" Then
            doc.PrinterSettings.PrinterName = Fu_le_Meuini("SAT", "ImpPadraoSAT", 100)
        End If

        ' The handlers run when the preview renders, and run again if the user prints from the
        ' dialog, so the header query repeats each time.
        AddHandler doc.BeginPrint, AddressOf Cabecalho_Print
        AddHandler doc.PrintPage, AddressOf Corpo_PrintPage

        Dim preview As New PrintPreviewDialog
        Dim doc2 As New PrintDocument
        preview.Document = doc

        preview.WindowState = FormWindowState.Maximized
        preview.PrintPreviewControl.Zoom = 2
        preview.Text = "Cancelamento"
        ' ShowDialog blocks until the preview is closed, so the disposals below run only after all
        ' printing for this call is done.
        preview.ShowDialog()
        preview.Dispose()
        doc.Dispose()
        doc2.Dispose()
    End Sub

    ''' <summary>
    ''' Fills the company header fields from the empresa row matching CodEmpresa. Null Fantasia and
    ''' IEstadual become empty strings. If no row matches, the fields keep their earlier values.
    ''' </summary>
    Public Sub Cabecalho_Print(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        If ConexaoEmpresa.State = ConnectionState.Closed Then ConexaoEmpresa.Open()
        Conexao = New OleDb.OleDbConnection(ConnectionString)
        If Conexao.State = ConnectionState.Closed Then Conexao.Open()

        Sql = "select * from empresa where código=?"
        cmd = New OleDb.OleDbCommand(Sql, ConexaoEmpresa)
        cmd.Parameters.AddWithValue("?", CodEmpresa)
        MyDR = cmd.ExecuteReader
        If MyDR.Read Then
            If IsDBNull(MyDR!Fantasia) Then
                eFantasia = ""
            Else
                eFantasia = MyDR!Fantasia
            End If

            eCNPJ = MyDR!cgc

            If IsDBNull(MyDR!IEstadual) Then
                eIE = ""
            Else
                eIE = MyDR!IEstadual
            End If

            ' The address is four columns joined by spaces and drawn as a single line.
            eEndereco = MyDR!Endereço & " " & MyDR!numero & " " & MyDR!bairro & " " & MyDR!cidade
        End If
        ' The reader is closed, but ConexaoEmpresa is left open for later use.
        MyDR.Close()
    End Sub

    ''' <summary>
    ''' No HasMorePages is set, so the extract is always one page. The layout uses fixed coordinates
    ''' from top to bottom: header, cancelled receipt data with its barcode and QR, then
    ''' cancellation data with its own barcode and QR.
    ''' </summary>
    Public Sub Corpo_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        'Logo marca
        If CaminhoLogoMarca <> "" Then
            ' The Using block frees the logo bitmap after each page, so the image file is not held
            ' open between previews.
            Using img As Bitmap = Bitmap.FromFile(CaminhoLogoMarca)
                e.Graphics.DrawImage(img, 110, 2, 80, 70)
            End Using
        End If

        e.Graphics.DrawString(eFantasia, FonteCupomGrande, Brushes.Black, 145, 65, Centralizado)
        e.Graphics.DrawString(eEndereco, FonteCupomNegrito, Brushes.Black, 15, 85, CresceDireita)

        If eIM = Nothing Then
            eIM = String.Empty
        End If

        e.Graphics.DrawString("CNPJ:" & eCNPJ & vbCrLf &
                              "IE:" & eIE & vbCrLf &
                              "IM:" & eIM, FonteCupomNegrito, Brushes.Black, 135, 110, Centralizado)

        '==========================================================================================================================================================
        e.Graphics.DrawString(LinhaPontilhada, FonteCupomNegrito, Brushes.Black, 5, 150, CresceDireita)
        e.Graphics.DrawString("Extrato No°: " & NumPedido, FonteCupomTituloNegrito, Brushes.Black, 63, 160, CresceDireita)

        e.Graphics.DrawString("CUPOM FISCAL ELETRÔNICO - SAT", FonteCupomTituloNegrito, Brushes.Black, 145, 175, Centralizado)
        e.Graphics.DrawString("CANCELAMENTO", FonteCupomTituloNegrito, Brushes.Black, 145, 188, Centralizado)

        e.Graphics.DrawString(LinhaPontilhada, FonteCupomNegrito, Brushes.Black, 5, 200, CresceDireita)

        e.Graphics.DrawString("DADOS DO CUPOM FISCAL ELETRÔNICO CANCELADO", FonteNormalNegrito, Brushes.Black, 5, 210, CresceDireita)

        e.Graphics.DrawString("CPF/CNPJ do Consumidor: " & CpfCnpjConsumidor, FonteNormal, Brushes.Black, 5, 230, CresceDireita)


        '=======================================================================================================================================================================
        'RECARREGAR O XML DO CFe AUTORIZADO ANTERIORMENTE
        Dim hoje As Date = Today
        ' Builds the path of the authorized XML for a given month, e.g. month 3 gives folder "03-"
        ' plus the year, so month folders sort as two digits.
        Dim arquivoDoMês = Function(dia As Date) CaixaModulo.PastaSistema & "\SAT\Autorizadas\" & Format(dia.Month, "#00") & "-" & dia.Year & "\CFe" & ChaveCFeCancelar & ".xml"
        Dim arquivoCFe As String = arquivoDoMês(hoje)
        ' Only the current month and the previous month are searched. If neither file exists,
        ' XDocument.Load throws and the page is not drawn.
        If Not System.IO.File.Exists(arquivoCFe) Then arquivoCFe = arquivoDoMês(hoje.AddMonths(-1))
        Dim filedoc As XDocument = XDocument.Load(arquivoCFe)


        Dim dEmi, hEmi, QRCode As String
        dEmi = String.Empty : hEmi = String.Empty : QRCode = String.Empty

        ' If several ide elements exist, the last one wins. If none exist, the values stay empty
        ' and the date prints as bare separators.
        For Each x As XElement In filedoc.Descendants("ide")
            dEmi = x.<dEmi>.Value
            hEmi = x.<hEmi>.Value
            QRCode = x.<assinaturaQRCODE>.Value
        Next

        '----

        Dim VlrTotal As String
        VlrTotal = String.Empty
        For Each x As XElement In filedoc.Descendants("total")
            ' The decimal point becomes a comma for display, e.g. 15.90 becomes 15,90. The same
            ' comma form also goes into the QR text.
            VlrTotal = Replace(x.<vCFe>.Value, ".", ",")
        Next
        e.Graphics.DrawString("TOTAL R$ " & VlrTotal, FonteNormalNegrito, Brushes.Black, 5, 242, CresceDireita)


        ' The first nine characters of the configured serial are shown as three dotted groups of
        ' three.
        Dim SerialSat As String = Mid(Fu_le_Meuini("SAT", "SerialSAT", 10), 1, 3) & "." & Mid(Fu_le_Meuini("SAT", "SerialSAT", 10), 4, 3) & "." & Mid(Fu_le_Meuini("SAT", "SerialSAT", 10), 7, 3)
        e.Graphics.DrawString("SAT No. ", FonteNormal, Brushes.Black, 112, 270, Centralizado)
        e.Graphics.DrawString(SerialSat, FonteNormalNegrito, Brushes.Black, 165, 270, Centralizado)

        ' Converts the yyyyMMdd date into dd/MM/yyyy and the hhmmss time into hh:mm:ss, e.g.
        ' 143005 becomes 14:30:05.
        Dim dEmiFormatado As String = Mid(dEmi, 7, 2) & "/" & Mid(dEmi, 5, 2) & "/" & Mid(dEmi, 1, 4)
        Dim hEmiFormatado As String = Mid(hEmi, 1, 2) & ":" & Mid(hEmi, 3, 2) & ":" & Mid(hEmi, 5, 2)
        e.Graphics.DrawString(dEmiFormatado & " - " & hEmiFormatado, FonteNormal, Brushes.Black, 142, 280, Centralizado)


        Dim ChaveCFeFormatada As String
        ' Splits the 44-digit key into eleven groups of four for readability. Mid returns empty
        ' past the end, so a shorter key leaves trailing separators.
        ChaveCFeFormatada = Mid(ChaveCFeCancelar, 1, 4) & " " & Mid(ChaveCFeCancelar, 5, 4) & " " & Mid(ChaveCFeCancelar, 9, 4) & " " & Mid(ChaveCFeCancelar, 13, 4) & " " & Mid(ChaveCFeCancelar, 17, 4) & " " & Mid(ChaveCFeCancelar, 21, 4) & " " & Mid(ChaveCFeCancelar, 25, 4) & " " & Mid(ChaveCFeCancelar, 29, 4) & " " & Mid(ChaveCFeCancelar, 33, 4) & " " & Mid(ChaveCFeCancelar, 37, 4) & " " & Mid(ChaveCFeCancelar, 41, 4)
        e.Graphics.DrawString(ChaveCFeFormatada, FonteNormal, Brushes.Black, 142, 300, Centralizado)

        tipo = BarcodeLib.TYPE.CODE128C

        ' Spaces are stripped again because Code 128 subset C encodes only digit pairs. The
        ' 44-digit key gives an even count.
        ChaveCFeFormatada = Replace(ChaveCFeFormatada, " ", "")
        ' The previous barcode bitmap is released before being replaced, so repeated page renders
        ' do not pile up images.
        If CBarras IsNot Nothing Then CBarras.Dispose()
        CBarras = b.Encode(tipo, ChaveCFeFormatada, Color.Black, Color.White)
        e.Graphics.DrawImage(CBarras, -2, 315, 290, 40)
        'CODIGO DE BARRAS------------

        Dim encoderQR As New QRCodeEncoder

        If CpfCnpjConsumidor <> "" Then
            ' Dots, hyphens and the "/" are removed, so only digits go in the QR text.
            CpfCnpjConsumidor = Replace(CpfCnpjConsumidor, ".", "").Replace("-", "").Replace("/", "")
        End If

        ' The QR text joins the key, the date and time run together, the total, the consumer
        ' digits and the signature with pipes.
        Dim qrCode1 As Image = encoderQR.Encode(ChaveCFeFormatada & "|" & dEmi & hEmi & "|" & VlrTotal & "|" & CpfCnpjConsumidor & "|" & QRCode)
        e.Graphics.DrawImage(qrCode1, 70, 380, 150, 150)
        qrCode1.Dispose()


        '=========================================================================================================================================================================================================================================================
        e.Graphics.DrawString(LinhaPontilhada, FonteCupomNegrito, Brushes.Black, 5, 550, CresceDireita)

        e.Graphics.DrawString("DADOS DO CUPOM FISCAL ELETRÔNICO DE CANCELAMENTO", FonteNormalNegrito, Brushes.Black, 4, 562, CresceDireita)

        e.Graphics.DrawString("SAT No. ", FonteNormal, Brushes.Black, 112, 590, Centralizado)
        e.Graphics.DrawString(SerialSat, FonteNormalNegrito, Brushes.Black, 165, 590, Centralizado)

        ' PIPES(7) holds the cancellation timestamp: the first 8 characters are the date and the
        ' next 6 are the time, formatted the same way as above.
        dEmi = Mid(PIPES(7), 1, 8)
        hEmi = Mid(PIPES(7), 9, 6)

        dEmiFormatado = Mid(dEmi, 7, 2) & "/" & Mid(dEmi, 5, 2) & "/" & Mid(dEmi, 1, 4)
        hEmiFormatado = Mid(hEmi, 1, 2) & ":" & Mid(hEmi, 3, 2) & ":" & Mid(hEmi, 5, 2)
        e.Graphics.DrawString(dEmiFormatado & " - " & hEmiFormatado, FonteNormal, Brushes.Black, 142, 600, Centralizado)

        '=================================================================================================================================================================================================================================================================================================
        Dim ChaveCanceladaFormatada As String = PIPES(8)
        ' Unlike the first QR, the whole PIPES(7) value goes into this QR without being split.
        Dim dEmi2 As String = PIPES(7)
        Dim QRCode2 As String = PIPES(9)
        Dim VlrTotal2 As String = PIPES(10)
        Dim CPFCNPJ2 As String = PIPES(11)

        ' Same grouping into fours as the cancelled key, using PIPES(8).
        ChaveCanceladaFormatada = Mid(ChaveCanceladaFormatada, 1, 4) & " " & Mid(ChaveCanceladaFormatada, 5, 4) & " " & Mid(ChaveCanceladaFormatada, 9, 4) & " " & Mid(ChaveCanceladaFormatada, 13, 4) & " " & Mid(ChaveCanceladaFormatada, 17, 4) & " " & Mid(ChaveCanceladaFormatada, 21, 4) & " " & Mid(ChaveCanceladaFormatada, 25, 4) & " " & Mid(ChaveCanceladaFormatada, 29, 4) & " " & Mid(ChaveCanceladaFormatada, 33, 4) & " " & Mid(ChaveCanceladaFormatada, 37, 4) & " " & Mid(ChaveCanceladaFormatada, 41, 4)
        e.Graphics.DrawString(ChaveCanceladaFormatada, FonteNormal, Brushes.Black, 142, 620, Centralizado)

        tipo = BarcodeLib.TYPE.CODE128C

        ChaveCanceladaFormatada = Replace(ChaveCanceladaFormatada, " ", "")
        If CBarras IsNot Nothing Then CBarras.Dispose()
        ' Reuses the CBarras field, disposing the first barcode, which has already been drawn onto
        ' the page.
        CBarras = b.Encode(tipo, ChaveCanceladaFormatada, Color.Black, Color.White)
        e.Graphics.DrawImage(CBarras, -2, 635, 290, 40)
        'CODIGO DE BARRAS------------

        Dim qrCode2A As Image = encoderQR.Encode(ChaveCanceladaFormatada & "|" & dEmi2 & "|" & VlrTotal2 & "|" & CPFCNPJ2 & "|" & QRCode2)
        ' The cancellation QR is drawn at the same size and horizontal position as the first one,
        ' lower on the page.
        e.Graphics.DrawImage(qrCode2A, 70, 700, 150, 150)
        qrCode2A.Dispose()
    End Sub

End Class
End Namespace
