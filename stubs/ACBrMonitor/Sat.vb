' Stand-in for ACBrMonitor's SAT.* commands (ACBrSAT), driving the SAT device stand-in of stubs/SAT.
Imports System.Net.NetworkInformation
Imports System.Runtime.InteropServices
Imports Pdv

''' <summary>
''' CF-e SAT: CriarEnviarCFe turns the sale INI into the device's sale XML, hands it to the SAT
''' device chosen by [SAT] Modelo and keeps the CF-e it returns as PathCFe\Vendas\yyyyMM\AD(key).xml.
''' The extract is printed or saved as PDF with its bar code and QR code.
''' </summary>
Public Module Sat
    Public Function Executar(ByVal Metodo As String, ByVal Args As String) As String
        Select Case Metodo
            Case "INICIALIZAR"
                Dispositivo()
                If Config.Ler("SAT", "CodigoAtivacao") = "" Then Return "ERRO: Código de ativação não informado ([SAT] CodigoAtivacao)"
                PastaIni("SAT", "PathCFe", "CFe")
                Return "OK: SAT Inicializado"
            Case "CONSULTARSAT"
                ' The device object is only created to check that [SAT] Modelo is supported and is
                ' never asked anything, so the reply is a fixed "SAT em operação" with a random
                ' session number, where ACBrMonitor answers with what the device itself returns.
                Dispositivo()
                Return "OK: " & Sessao() & "|08000|SAT em operação||"
            Case "CONSULTARSTATUSOPERACIONAL" : Return StatusOperacional()
            Case "CRIARENVIARCFE" : Return CriarEnviarCFe(Caminho(Args))
            Case "EXTRAIRLOGS"
                ' This writes ACBrMonitor's own log file to the given path, or empty text when
                ' there is none. ACBrSAT's ExtrairLogs instead gathers the log kept inside the SAT
                ' device.
                Dim Log = Path.Combine(Pasta, Config.Ler("ACBrMonitor", "Arquivo_Log", "ACBrMonitor-log.txt"))
                File.WriteAllText(Caminho(Args), If(File.Exists(Log), File.ReadAllText(Log), ""))
                Return "OK: Log extraído em " & Caminho(Args)
            Case "GERARPDFEXTRATOVENDA"
                Dim Xml = Caminho(Args)
                Dim Pdf = Path.Combine(PastaIni("DANFE", "PathPDF", "PDF"), Path.GetFileNameWithoutExtension(Xml) & ".pdf")
                Extrato(Carregar(Xml)).SalvarPdf(Pdf)
                Return "OK: PDF gerado" & vbCrLf & "Arquivo=" & Pdf
            Case "IMPRIMIREXTRATOVENDA"
                Dim Xml = Caminho(Args)
                Extrato(Carregar(Xml)).Imprimir(Config.Ler("SAT", "Impressora", Config.Ler("Impressao", "Impressora")), 1, Path.GetFileName(Xml))
                Return "OK: Extrato impresso"
        End Select
        Return "ERRO: Comando não reconhecido: SAT." & Metodo
    End Function

    Private Function Dispositivo() As classFuncoesSAT
        Select Case Config.Ler("SAT", "Modelo", "Bematech").ToUpperInvariant()
            Case "BEMATECH" : Return New classFuncoesSAT_BemaSAT()
            Case "DIMEP" : Return New classFuncoesSAT_DSAT()
            Case "SWEDA" : Return New classFuncoesSAT_Sweda()
        End Select
        Throw New InvalidOperationException("Modelo de SAT não suportado: " & Config.Ler("SAT", "Modelo"))
    End Function

    Private Function Sessao() As String
        Return New Random().Next(100000, 999999).ToString()
    End Function

    Private Function Carregar(ByVal Xml As String) As XDocument
        If Not File.Exists(Xml) Then Throw New FileNotFoundException("Arquivo não encontrado: " & Xml)
        Return XDocument.Load(Xml)
    End Function

    Private Function StatusOperacional() As String
        Dim Rede = NetworkInterface.GetAllNetworkInterfaces().FirstOrDefault(Function(n) n.OperationalStatus = OperationalStatus.Up AndAlso n.NetworkInterfaceType <> NetworkInterfaceType.Loopback)
        Dim Ip = Rede?.GetIPProperties().UnicastAddresses.FirstOrDefault(Function(a) a.Address.AddressFamily = Net.Sockets.AddressFamily.InterNetwork)
        ' The device's certificate: issued when the device was first used here, valid for five years.
        Dim ArquivoCert = Path.Combine(Pasta, "SAT-certificado.dat")
        If Not File.Exists(ArquivoCert) Then File.WriteAllText(ArquivoCert, Today.ToString("yyyy-MM-dd"))
        Dim Emissao = Date.ParseExact(File.ReadAllText(ArquivoCert).Trim, "yyyy-MM-dd", CultureInfo.InvariantCulture)
        Dim r As New System.Text.StringBuilder
        r.AppendLine("OK: " & Sessao() & "|10000|Resposta com Sucesso.||")
        r.AppendLine("[Status]")
        r.AppendLine("TIPO_LAN=DHCP").AppendLine("LAN_IP=" & If(Ip?.Address.ToString(), "0.0.0.0")).AppendLine("LAN_MAC=" & Rede?.GetPhysicalAddress().ToString())
        r.AppendLine("STATUS_LAN=" & If(Rede Is Nothing, "NAO_CONECTADO", "CONECTADO"))
        r.AppendLine("VER_LAYOUT=00.07").AppendLine("DH_ATUAL=" & Now.ToString("yyyyMMddHHmmss"))
        r.AppendLine("CERT_EMISSAO=" & DataLocal(Emissao)).AppendLine("CERT_VENCIMENTO=" & DataLocal(Emissao.AddYears(5)))
        r.AppendLine("ESTADO_OPERACAO=DESBLOQUEADO")
        r.AppendLine("DH_ULTIMA=" & Now.ToString("yyyyMMddHHmmss"))
        Return r.ToString()
    End Function

    ''' <summary>The sale XML the device expects (layout 0.07) from the ACBr SAT INI.</summary>
    Private Function CriarEnviarCFe(ByVal Arquivo As String) As String
        If Not File.Exists(Arquivo) Then Return "ERRO: Arquivo não encontrado: " & Arquivo & vbCrLf & "Resultado="
        Dim Ini As New Ini(Arquivo)
        Dim Campos = Function(Secao As String, Nomes As String()) Nomes.Where(Function(n) Ini.Ler(Secao, n) <> "").Select(Function(n) New XElement(n, Ini.Ler(Secao, n)))
        Dim Inf As New XElement("infCFe", New XAttribute("versaoDadosEnt", Ini.Ler("infCFe", "versao", "0.07")),
            New XElement("ide", New XElement("CNPJ", Ini.Ler("Identificacao", "CNPJ", Config.Ler("SAT", "CNPJSH"))), New XElement("signAC", Ini.Ler("Identificacao", "signAC")),
                New XElement("numeroCaixa", CInt(Val(Ini.Ler("Identificacao", "numeroCaixa", "1"))).ToString("000"))),
            New XElement("emit", Campos("Emitente", {"CNPJ", "IE", "IM"}), New XElement("indRatISSQN", Ini.Ler("Emitente", "indRatISSQN", "N"))))
        Dim Doc = Digitos(Ini.Ler("Destinatario", "CNPJCPF"))
        Inf.Add(New XElement("dest", If(Doc = "", Nothing, New XElement(If(Doc.Length = 11, "CPF", "CNPJ"), Doc)), Campos("Destinatario", {"xNome"})))
        For Each s In Ini.Numeradas("Produto")
            Dim n = s.Substring(7)
            Dim Csosn = Ini.Ler("ICMS" & n, "CSOSN")
            Dim Icms = If(Csosn <> "", New XElement(If(Csosn = "900", "ICMSSN900", "ICMSSN102"), New XElement("Orig", Ini.Ler("ICMS" & n, "Orig", "0")), New XElement("CSOSN", Csosn)),
                New XElement("ICMS40", New XElement("Orig", Ini.Ler("ICMS" & n, "Orig", "0")), New XElement("CST", Ini.Ler("ICMS" & n, "CST", "41"))))
            Inf.Add(New XElement("det", New XAttribute("nItem", CInt(n)),
                New XElement("prod", Campos(s, {"cProd", "cEAN", "xProd", "NCM", "CEST", "CFOP", "uCom"}), New XElement("qCom", Dec(Num(Ini.Ler(s, "qCom")), 4)),
                    New XElement("vUnCom", Dec(Num(Ini.Ler(s, "vUnCom")))), New XElement("indRegra", Ini.Ler(s, "indRegra", "A")),
                    {"vDesc", "vOutro"}.Where(Function(c) Num(Ini.Ler(s, c)) > 0).Select(Function(c) New XElement(c, Dec(Num(Ini.Ler(s, c)))))),
                New XElement("imposto", New XElement("ICMS", Icms),
                    New XElement("PIS", New XElement("PISSN", New XElement("CST", Ini.Ler("PIS" & n, "CST", "49")))),
                    New XElement("COFINS", New XElement("COFINSSN", New XElement("CST", Ini.Ler("COFINS" & n, "CST", "49")))))))
        Next
        Dim Total As New XElement("total")
        If Num(Ini.Ler("DescAcrEntr", "vDescSubtot")) > 0 OrElse Num(Ini.Ler("DescAcrEntr", "vAcresSubtot")) > 0 Then
            Total.Add(New XElement("DescAcrEntr", {"vDescSubtot", "vAcresSubtot"}.Where(Function(c) Num(Ini.Ler("DescAcrEntr", c)) > 0).Select(Function(c) New XElement(c, Dec(Num(Ini.Ler("DescAcrEntr", c)))))))
        End If
        If Ini.Ler("Total", "vCFeLei12741") <> "" Then Total.Add(New XElement("vCFeLei12741", Dec(Num(Ini.Ler("Total", "vCFeLei12741")))))
        Inf.Add(Total)
        Inf.Add(New XElement("pgto", Ini.Numeradas("Pagto").Select(Function(s) New XElement("MP", New XElement("cMP", Ini.Ler(s, "cMP", "01")), New XElement("vMP", Dec(Num(Ini.Ler(s, "vMP"))))))))
        If Ini.Ler("DadosAdicionais", "infCpl") <> "" Then Inf.Add(New XElement("infAdic", New XElement("infCpl", Ini.Ler("DadosAdicionais", "infCpl"))))
        Dim Venda = New XDocument(New XElement("CFe", Inf)).ToString(SaveOptions.DisableFormatting)

        Dim Numero = Sessao()
        Dim Resposta = Marshal.PtrToStringAnsi(Dispositivo().EnviarDadosVenda(Numero, Config.Ler("SAT", "CodigoAtivacao"), Venda))
        Dim f = Resposta.Split("|"c)
        If f.Length < 9 OrElse f(1) <> "06000" Then
            Return "ERRO: " & If(f.Length > 3, f(3), Resposta) & vbCrLf & "CodigoDeRetorno=" & If(f.Length > 1, CInt(Val(f(1))).ToString(), "") & vbCrLf & "Resultado=" & Resposta
        End If
        Dim Chave = f(8).Substring(3)
        Dim Destino = Path.Combine(PastaIni("SAT", "PathCFe", "CFe"), "Vendas", Now.ToString("yyyyMM"), "AD" & Chave & ".xml")
        Directory.CreateDirectory(Path.GetDirectoryName(Destino))
        File.WriteAllBytes(Destino, Convert.FromBase64String(f(6)))
        Dim r As New System.Text.StringBuilder
        r.AppendLine("OK: " & f(3)).AppendLine("[ENVIO]").AppendLine("NumeroSessao=" & Numero).AppendLine("CodigoDeRetorno=" & CInt(Val(f(1))))
        r.AppendLine("Arquivo=" & Destino).AppendLine("RetornoStr=" & f(3)).AppendLine("XML=" & f(6))
        Return r.ToString()
    End Function

    Private Function V(ByVal e As XElement, ByVal Nome As String) As String
        Dim x = e?.Descendants(Nome).FirstOrDefault()
        Return If(x Is Nothing, "", x.Value)
    End Function

    ''' <summary>The CF-e SAT extract: emitter, consumer, items, totals, payments, key as bar code and the QR code.</summary>
    Private Function Extrato(ByVal Doc As XDocument) As Documento
        Dim Inf = Doc.Root.Element("infCFe")
        If Inf Is Nothing Then Throw New InvalidDataException("XML de CF-e inválido")
        Dim Chave = Inf.Attribute("Id").Value.Substring(3)
        Dim Emit = Inf.Element("emit")
        Dim Ide = Inf.Element("ide")
        Dim d As New Documento
        If V(Emit, "xNome") <> "" Then d.Texto(V(Emit, "xNome"), True, True)
        d.Texto("CNPJ " & V(Emit, "CNPJ") & "  IE " & V(Emit, "IE") & If(V(Emit, "IM") <> "", "  IM " & V(Emit, "IM"), ""), True)
        d.Traco()
        d.Texto("Extrato No. " & V(Ide, "nCFe"), True, True)
        d.Texto("CUPOM FISCAL ELETRÔNICO - SAT", True, True)
        If V(Ide, "tpAmb") = "2" Then d.Texto("= T E S T E =", True, True)
        d.Traco()
        Dim Dest = Inf.Element("dest")
        Dim Consumidor = V(Dest, "CPF") & V(Dest, "CNPJ")
        d.Texto("CPF/CNPJ do Consumidor: " & If(Consumidor = "", "não informado", Consumidor))
        d.Traco()
        d.Texto("#|COD|DESC|QTD|UN|VL UN R$|VL ITEM R$", False, True)
        For Each Det In Inf.Elements("det")
            Dim p = Det.Element("prod")
            d.Texto(Det.Attribute("nItem").Value & " " & V(p, "cProd") & " " & V(p, "xProd"))
            d.Par("  " & Num(V(p, "qCom")).ToString("0.###", CultureInfo.InvariantCulture) & " " & V(p, "uCom") & " x " & V(p, "vUnCom"), V(p, "vItem"))
        Next
        d.Traco()
        Dim Desc = Num(V(Inf.Element("total"), "vDescSubtot"))
        If Desc > 0 Then d.Par("Desconto sobre subtotal", "-" & Dec(Desc))
        d.Par("TOTAL R$", V(Inf.Element("total"), "vCFe"), True)
        For Each Mp In Inf.Descendants("MP")
            d.Par(NFe.FormaPagamento(V(Mp, "cMP")), Dec(Num(V(Mp, "vMP"))))
        Next
        d.Par("Troco R$", Dec(Num(V(Inf, "vTroco"))))
        If V(Inf, "vCFeLei12741") <> "" Then d.Texto("Valor aproximado dos tributos deste cupom R$ " & V(Inf, "vCFeLei12741") & " (Lei Fed. 12.741/2012)")
        If V(Inf, "infCpl") <> "" Then d.Texto(V(Inf, "infCpl"))
        d.Traco()
        Dim Emissao = Date.ParseExact(V(Ide, "dEmi") & V(Ide, "hEmi"), "yyyyMMddHHmmss", CultureInfo.InvariantCulture)
        d.Texto("SAT No. " & V(Ide, "nserieSAT"), True, True)
        d.Texto(Emissao.ToString("dd/MM/yyyy - HH:mm:ss"), True)
        d.Texto(String.Join(" ", Enumerable.Range(0, 11).Select(Function(i) Chave.Substring(i * 4, 4))), True)
        d.CodigoDeBarras(Chave)
        d.QRCode(Chave & "|" & V(Ide, "dEmi") & V(Ide, "hEmi") & "|" & V(Inf.Element("total"), "vCFe") & "|" & Consumidor & "|" & V(Ide, "assinaturaQRCODE"))
        Return d
    End Function
End Module
