' Stand-in for the SAT-CF-e devices (vendor DLLs wrapped by classFuncoesSAT_*): answers computed from the XML sent.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text
Namespace Pdv
''' <summary>
''' Common type of the SAT modules held in FuncaoSAT. Each call answers as the device does: a
''' pointer to an ANSI text of fields separated by "|" (sessão|EEEEE|CCCC|mensagem|cod|
''' mensagemSEFAZ|CF-e em Base64|AAAAMMDDHHMMSS|CFe+chave|...). The CF-e, its 44-digit key, number
''' and totals are computed from the XML given; the device's CF-e counter and last key are kept in
''' one file of the machine's user, so the PDV and ACBrMonitor talk to the same device.
''' </summary>
Public MustInherit Class classFuncoesSAT
    Protected MustOverride ReadOnly Property NumeroSerie As String
    Private Const cUF As String = "35"
    Private UltimaResposta As IntPtr = IntPtr.Zero

    Private ReadOnly Property ArquivoEstado As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.Create), "SAT-" & NumeroSerie & ".dat")
        End Get
    End Property

    ''' <summary>
    ''' Sale: fields 8 key, 9 total, 10 consumer CPF/CNPJ, 11 QR-code signature.
    ''' </summary>
    Public Function EnviarDadosVenda(ByVal numeroSessao As String, ByVal codigoDeAtivacao As String, ByVal dadosVenda As String) As IntPtr
        ' Only the length of the code is checked here, so any 8 to 32 characters pass. A real SAT
        ' answers 06001 to any code other than the one it was activated with.
        If Not AtivacaoValida(codigoDeAtivacao) Then Return Responder(numeroSessao & "|06001|0000|Código de ativação inválido.||")
        Dim Doc As XDocument
        Try
            Doc = XDocument.Parse(dadosVenda)
        Catch ex As Exception
            Return Responder(numeroSessao & "|06010|1999|Erro de validação do conteúdo.||")
        End Try
        Dim inf As XElement = Doc.Root.Element("infCFe")
        If inf Is Nothing OrElse inf.Element("ide") Is Nothing OrElse inf.Element("emit") Is Nothing OrElse Not inf.Elements("det").Any Then
            Return Responder(numeroSessao & "|06010|1999|Erro de validação do conteúdo.||")
        End If

        Dim Total As Decimal = 0
        For Each det As XElement In inf.Elements("det")
            Dim prod As XElement = det.Element("prod")
            Dim vItem As Decimal = Math.Round(Num(prod, "qCom") * Num(prod, "vUnCom"), 2) - Num(prod, "vDesc") + Num(prod, "vOutro")
            prod.Add(New XElement("vItem", Dec(vItem)))
            Total += vItem
        Next
        Dim DescAcr As XElement = If(inf.Element("total") IsNot Nothing, inf.Element("total").Element("DescAcrEntr"), Nothing)
        Total += Num(DescAcr, "vAcresSubtot") - Num(DescAcr, "vDescSubtot")
        Dim Pago As Decimal = 0
        If inf.Element("pgto") IsNot Nothing Then
            For Each MP As XElement In inf.Element("pgto").Elements("MP")
                Pago += Num(MP, "vMP")
            Next
            inf.Element("pgto").Add(New XElement("vTroco", Dec(Math.Max(Pago - Total, 0))))
        End If
        If inf.Element("total") Is Nothing Then inf.Add(New XElement("total"))
        inf.Element("total").Add(New XElement("vCFe", Dec(Total)))

        Dim Consumidor As String = ""
        If inf.Element("dest") IsNot Nothing Then Consumidor = If(inf.Element("dest").Element("CPF"), inf.Element("dest").Element("CNPJ"))?.Value
        Dim Emitido = Emitir(Doc, inf, inf.Element("emit").Element("CNPJ")?.Value, Total, If(Consumidor, ""))
        Return Responder(numeroSessao & "|06000|0000|Emitido com sucesso + conteúdo notas.|||" & Emitido.Base64 & "|" & Emitido.Momento & "|CFe" & Emitido.Chave & "|" & Dec(Total) & "|" & If(Consumidor, "") & "|" & Emitido.Assinatura)
    End Function

    ''' <summary>
    ''' Cancels the last sale only (chave = "CFe" + its key). Fields 8 key of the cancelling CF-e,
    ''' 9 QR-code signature, 10 total, 11 consumer CPF/CNPJ, as the cancel slip reads them.
    ''' </summary>
    Public Function CancelarUltimaVenda(ByVal numeroSessao As String, ByVal codigoDeAtivacao As String, ByVal chave As String, ByVal dadosCancelamento As String) As IntPtr
        If Not AtivacaoValida(codigoDeAtivacao) Then Return Responder(numeroSessao & "|07001|0000|Código de ativação inválido.||")
        Dim Estado() As String = LerEstado()
        ' A last sale of any age is accepted here. A real SAT refuses to cancel a CF-e issued more
        ' than 30 minutes before.
        If Estado(1) = "" OrElse "CFe" & Estado(1) <> chave Then
            Return Responder(numeroSessao & "|07007|1412|Rejeição: CF-e-SAT não é o último emitido por este equipamento.||")
        End If
        Dim Doc As XDocument
        Try
            Doc = XDocument.Parse(dadosCancelamento)
        Catch ex As Exception
            Return Responder(numeroSessao & "|07010|1999|Erro de validação do conteúdo.||")
        End Try
        Dim inf As XElement = Doc.Root.Element("infCFe")
        If inf Is Nothing Then Return Responder(numeroSessao & "|07010|1999|Erro de validação do conteúdo.||")
        inf.SetAttributeValue("chCanc", chave)
        Dim Total As Decimal = Val(Estado(2))
        Dim Consumidor As String = Estado(3)
        inf.Add(New XElement("total", New XElement("vCFe", Dec(Total))))
        Dim Emitido = Emitir(Doc, inf, Estado(4), Total, Consumidor)
        Return Responder(numeroSessao & "|07000|0000|Cupom cancelado com sucesso + conteúdo CF-e-SAT cancelado.|||" & Emitido.Base64 & "|" & Emitido.Momento & "|CFe" & Emitido.Chave & "|" & Emitido.Assinatura & "|" & Dec(Total) & "|" & Consumidor)
    End Function

    ''' <summary>
    ''' Numbers the CF-e, computes its key (cUF, AAMM, CNPJ, model 59, series, number, random code,
    ''' check digit modulo 11), fills ide and returns the document in Base64.
    ''' </summary>
    Private Function Emitir(ByVal Doc As XDocument, ByVal inf As XElement, ByVal CNPJ As String, ByVal Total As Decimal, ByVal Consumidor As String) As (Base64 As String, Chave As String, Momento As String, Assinatura As String)
        Dim Estado() As String = LerEstado()
        Dim nCFe As Integer = (Val(Estado(0)) Mod 999999) + 1
        Dim Agora As Date = Now
        Dim cNF As String = (Math.Abs(BitConverter.ToInt32(Hash(Doc.ToString()), 0)) Mod 1000000).ToString("000000")
        CNPJ = Right(New String("0"c, 14) & New String(If(CNPJ, "").Where(AddressOf Char.IsDigit).ToArray()), 14)
        Dim Base As String = cUF & Agora.ToString("yyMM") & CNPJ & "59" & NumeroSerie & nCFe.ToString("000000") & cNF
        Dim Chave As String = Base & DigitoVerificador(Base)
        Dim Momento As String = Agora.ToString("yyyyMMddHHmmss")
        Dim Assinatura As String = Convert.ToBase64String(Hash(Chave & "|" & Momento & "|" & Dec(Total) & "|" & Consumidor))

        inf.SetAttributeValue("Id", "CFe" & Chave)
        inf.SetAttributeValue("versao", "0.07")
        Dim ide As XElement = inf.Element("ide")
        If ide Is Nothing Then
            ide = New XElement("ide")
            inf.AddFirst(ide)
        End If
        ide.AddFirst(New XElement("cUF", cUF), New XElement("cNF", cNF), New XElement("mod", "59"),
                     New XElement("nserieSAT", NumeroSerie), New XElement("nCFe", nCFe.ToString("000000")),
                     New XElement("dEmi", Agora.ToString("yyyyMMdd")), New XElement("hEmi", Agora.ToString("HHmmss")),
                     New XElement("cDV", Right(Chave, 1)), New XElement("tpAmb", "2"))
        ide.Add(New XElement("assinaturaQRCODE", Assinatura))

        ' The counter and last key are kept in a file for each user and serial number here, while
        ' a real SAT keeps them in the device itself. If the file is deleted, Val("") gives 0 and
        ' numbering starts again at 000001.
        File.WriteAllLines(ArquivoEstado, {nCFe.ToString(), Chave, Dec(Total), Consumidor, CNPJ})
        ' The CF-e is returned with no XML signature element, unlike a real SAT, which signs it
        ' with its own certificate before returning it.
        Return (Convert.ToBase64String(Encoding.UTF8.GetBytes(Doc.ToString(SaveOptions.DisableFormatting))), Chave, Momento, Assinatura)
    End Function

    Private Function DigitoVerificador(ByVal Base As String) As String
        Dim Soma As Integer = 0
        Dim Peso As Integer = 2
        For i As Integer = Base.Length - 1 To 0 Step -1
            Soma += (AscW(Base(i)) - 48) * Peso
            Peso = If(Peso = 9, 2, Peso + 1)
        Next
        Dim Resto As Integer = Soma Mod 11
        Return If(Resto < 2, "0", (11 - Resto).ToString())
    End Function

    ''' <summary>
    ''' The activation code is 8 to 32 characters long.
    ''' </summary>
    Private Function AtivacaoValida(ByVal Codigo As String) As Boolean
        Return Codigo IsNot Nothing AndAlso Codigo.Trim.Length >= 8 AndAlso Codigo.Trim.Length <= 32
    End Function

    Private Function LerEstado() As String()
        Dim Linhas As New List(Of String)
        If File.Exists(ArquivoEstado) Then Linhas.AddRange(File.ReadAllLines(ArquivoEstado))
        While Linhas.Count < 5
            Linhas.Add("")
        End While
        Return Linhas.ToArray()
    End Function

    ''' <summary>
    ''' Keeps the reply alive until the next call, as the device library does with its buffer.
    ''' </summary>
    Private Function Responder(ByVal Texto As String) As IntPtr
        If UltimaResposta <> IntPtr.Zero Then Marshal.FreeHGlobal(UltimaResposta)
        UltimaResposta = Marshal.StringToHGlobalAnsi(Texto)
        Return UltimaResposta
    End Function

    Private Shared Function Hash(ByVal Texto As String) As Byte()
        Using Sha As SHA256 = SHA256.Create()
            Return Sha.ComputeHash(Encoding.UTF8.GetBytes(Texto))
        End Using
    End Function

    Private Shared Function Num(ByVal Pai As XElement, ByVal Nome As String) As Decimal
        Dim Valor As Decimal
        If Pai Is Nothing OrElse Pai.Element(Nome) Is Nothing Then Return 0
        Decimal.TryParse(Pai.Element(Nome).Value, NumberStyles.Number, CultureInfo.InvariantCulture, Valor)
        Return Valor
    End Function

    Private Shared Function Dec(ByVal Valor As Decimal) As String
        Return Valor.ToString("0.00", CultureInfo.InvariantCulture)
    End Function
End Class

Public Class classFuncoesSAT_BemaSAT
    Inherits classFuncoesSAT
    Protected Overrides ReadOnly Property NumeroSerie As String
        Get
            Return "900001231"
        End Get
    End Property
End Class

Public Class classFuncoesSAT_DSAT
    Inherits classFuncoesSAT
    Protected Overrides ReadOnly Property NumeroSerie As String
        Get
            Return "900004019"
        End Get
    End Property
End Class

Public Class classFuncoesSAT_Sweda
    Inherits classFuncoesSAT
    Protected Overrides ReadOnly Property NumeroSerie As String
        Get
            Return "900008234"
        End Get
    End Property
End Class
End Namespace
