' Stand-in for the Bematech fiscal printer library (BemaFI32.dll): a connected printer whose paper is the file BemaFI32.txt.
Imports System.IO
Namespace Pdv
''' <summary>
''' The BemaFI32 calls the program makes, answering with the library's status codes (1 done).
''' The printer's counters (receipt number, open receipt, day of the last Z reduction) are kept in
''' BemaFI32.dat beside the program; what it prints is appended to BemaFI32.txt.
''' </summary>
Module ModuloBematech
    Private PortaAberta As Boolean

    Private ReadOnly Property Pasta As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    ''' <summary>
    ''' 0 receipt number, 1 receipt open ("1"), 2 date of the last Z reduction (yyyyMMdd), 3 date
    ''' of the first movement after it.
    ''' </summary>
    Private Function Estado() As String()
        Dim Linhas As New List(Of String)
        Dim Arquivo As String = Path.Combine(Pasta, "BemaFI32.dat")
        If File.Exists(Arquivo) Then Linhas.AddRange(File.ReadAllLines(Arquivo))
        While Linhas.Count < 4
            Linhas.Add("")
        End While
        Return Linhas.ToArray()
    End Function

    Private Sub Gravar(ByVal Valores() As String)
        File.WriteAllLines(Path.Combine(Pasta, "BemaFI32.dat"), Valores)
    End Sub

    Private Sub Imprimir(ByVal ParamArray Linhas() As String)
        File.AppendAllLines(Path.Combine(Pasta, "BemaFI32.txt"), Linhas.Concat({Now.ToString("dd/MM/yyyy HH:mm:ss"), New String("-"c, 48)}))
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
        If Val(E(0)) = 0 Then Return 0
        Imprimir("CUPOM FISCAL CANCELADO", "COO: " & Val(E(0)).ToString("000000"))
        E(1) = ""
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
