' Stand-in for the Bematech fiscal printer library (BemaFI32.dll): a connected printer, the one ACBrMonitor's ECF prints on.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Namespace Pdv
''' <summary>
''' The BemaFI32 calls the program makes, answering with the library's status codes (1 done).
''' The printer's counters (receipt number, open receipt, day of the last Z reduction, the last
''' coupon) are kept in BemaFI32.dat in the user's ~/.local/share, one printer for the PDV and
''' ACBrMonitor's ECF (compiled in too); what it prints goes to the default printer.
''' </summary>
Module ModuloBematech
    Private PortaAberta As Boolean

    Private ReadOnly Property Arquivo As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.Create), "BemaFI32.dat")
        End Get
    End Property

    ''' <summary>
    ''' 0 receipt number, 1 receipt open ("1"), 2 date of the last Z reduction (yyyyMMdd), 3 date
    ''' of the first movement after it, 4 total of the last coupon while it can be cancelled.
    ''' </summary>
    Private Function Estado() As String()
        Dim Linhas As New List(Of String)
        If File.Exists(Arquivo) Then Linhas.AddRange(File.ReadAllLines(Arquivo))
        While Linhas.Count < 5
            Linhas.Add("")
        End While
        Return Linhas.ToArray()
    End Function

    Private Sub Gravar(ByVal Valores() As String)
        File.WriteAllLines(Arquivo, Valores)
    End Sub

    Private Sub Imprimir(ByVal ParamArray Linhas() As String)
        Dim Texto As String = String.Join(vbLf, Linhas.Concat({Now.ToString("dd/MM/yyyy HH:mm:ss"), New String("-"c, 48)}))
        Using Papel As New PrintDocument, Fonte As New Font(FontFamily.GenericMonospace, 7.2F)
            Papel.DocumentName = Linhas(0)
            Papel.PrintController = New StandardPrintController()
            AddHandler Papel.PrintPage, Sub(s, e) e.Graphics.DrawString(Texto, Fonte, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Top)
            Papel.Print()
        End Using
    End Sub

    ''' <summary>
    ''' A document of ACBrMonitor's ECF takes the next COO; the coupon before it can no longer be cancelled.
    ''' </summary>
    Public Sub ProximoCOO()
        Dim E() As String = Estado()
        E(0) = (Val(E(0)) + 1).ToString()
        E(4) = ""
        Gravar(E)
    End Sub

    ''' <summary>
    ''' A coupon closed by ACBrMonitor's ECF: the last document, which CancelaCupom may cancel.
    ''' </summary>
    Public Sub CupomFechado(ByVal Total As Decimal)
        Dim E() As String = Estado()
        E(4) = Total.ToString("0.00", Globalization.CultureInfo.InvariantCulture)
        Gravar(E)
    End Sub

    Public Function Bematech_FI_AbrePortaSerial() As Integer
        PortaAberta = True
        Return 1
    End Function

    Public Function Bematech_FI_VerificaImpressoraLigada() As Integer
        Return If(PortaAberta, 1, -4)
    End Function

    Public Function Bematech_FI_LeituraX() As Integer
        Dim E() As String = Estado()
        Imprimir("LEITURA X", "COO: " & Val(E(0)).ToString("000000"))
        Return 1
    End Function

    Public Function Bematech_FI_CancelaCupom() As Integer
        Dim E() As String = Estado()
        If E(1) <> "1" AndAlso E(4) = "" Then Return 0
        Imprimir("CUPOM FISCAL CANCELADO", "COO: " & Val(E(0)).ToString("000000"), "TOTAL R$ " & E(4))
        E(1) = ""
        E(4) = ""
        Gravar(E)
        Return 1
    End Function

    ''' <summary>
    ''' Date and time may be empty: the printer's clock is used.
    ''' </summary>
    Public Function Bematech_FI_ReducaoZ(ByVal Data As String, ByVal Hora As String) As Integer
        Dim E() As String = Estado()
        If E(1) = "1" Then Return 0
        Imprimir("REDUCAO Z", "COO: " & Val(E(0)).ToString("000000"))
        E(2) = Today.ToString("yyyyMMdd")
        E(3) = ""
        Gravar(E)
        Return 1
    End Function

    ''' <summary>
    ''' Fills the 79-character buffer with the programmed rates, 4 digits each, comma separated.
    ''' </summary>
    Public Function Bematech_FI_RetornoAliquotas(ByRef Aliquotas As String) As Integer
        Dim Taxas As String = "1800,1200,0700,0400"
        Aliquotas = Left(Taxas & Space(79), 79)
        Return 1
    End Function

    Public Function Bematech_FI_NumeroCupom(ByRef NumeroCupom As String) As Integer
        NumeroCupom = Val(Estado()(0)).ToString("000000")
        Return 1
    End Function

    ''' <summary>
    ''' "1" when the day of the last movement has ended without a Z reduction.
    ''' </summary>
    Public Function Bematech_FI_VerificaZPendente(ByRef ZPendente As String) As Integer
        Dim E() As String = Estado()
        ZPendente = If(E(3) <> "" AndAlso E(3) < Today.ToString("yyyyMMdd"), "1", "0")
        Return 1
    End Function

    ''' <summary>
    ''' Status bytes of the MFD printer: ACK 6, ST1/ST2 0 when idle; Erro 7 while a receipt is open.
    ''' </summary>
    Public Function Bematech_FI_RetornoImpressoraMFD(ByRef ACK As Integer, ByRef ST1 As Integer, ByRef ST2 As Integer, ByRef Erro As Integer) As Integer
        ACK = 6
        ST1 = 0
        ST2 = 0
        Erro = If(Estado()(1) = "1", 7, 0)
        Return 1
    End Function
End Module
End Namespace
