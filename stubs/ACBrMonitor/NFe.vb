' Stand-in for ACBrMonitor's NFE.* commands and, behind EnviarNFe, the SEFAZ NFC-e authorisation service.
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Xml

''' <summary>
''' NFC-e from the PDV's INI: CriarNFe writes the XML named by its 44-digit key in PathSalvar,
''' AssinarNFe signs it with the certificate of the user's store, ValidarNFe checks it, EnviarNFe
''' checks it as the authorisation service does and, when accepted, writes the authorised XML
''' (nfeProc with protocol) in PathNFe. The DANFE is printed or saved as PDF in PathPDF.
''' </summary>
Public Module NFe
    Private ReadOnly Ns As XNamespace = "http://www.portalfiscal.inf.br/nfe"
    Private Const VerAplic As String = "SP_NFCE_PL_009_V400"

    Public Function Executar(ByVal Metodo As String, ByVal Args As String) As String
        Dim Campos = Args.Split(","c)
        Select Case Metodo
            Case "ATIVO" : Return "OK: Ativo"
            Case "CERTIFICADODATAVENCIMENTO"
                Dim c = Certificado()
                If c Is Nothing Then Return "ERRO: Certificado não encontrado"
                Return "OK: " & DataLocal(c.NotAfter)
            Case "CRIARNFE" : Return CriarNFe(Caminho(Args))
            Case "ASSINARNFE"
                Dim Arquivo = Caminho(Campos(0))
                Dim Doc = Carregar(Arquivo)
                Dim Erro = Assinar(Doc)
                If Erro <> "" Then Return "ERRO: " & Erro
                Doc.Save(Arquivo)
                Return "OK: " & Arquivo
            Case "VALIDARNFE"
                Dim Erros = Validar(Carregar(Caminho(Campos(0))))
                Return If(Erros.Count = 0, "OK: XML válido", "ERRO: " & String.Join(vbCrLf, Erros))
            Case "ENVIARNFE" : Return Enviar(Caminho(Campos(0)), Campos.Length < 3 OrElse Campos(2).Trim <> "0")
            Case "IMPRIMIRDANFE"
                Dim Arquivo = Caminho(Campos(0))
                Dim Vias = If(Campos.Length > 2, CInt(Math.Max(1, Val(Campos(2)))), 1)
                Danfe(Carregar(Arquivo)).Imprimir(If(Campos.Length > 1, Campos(1).Trim, Config.Ler("Impressao", "Impressora")), Vias, Path.GetFileName(Arquivo))
                Return "OK: DANFE impresso"
            Case "IMPRIMIRDANFEPDF"
                Dim Doc = Carregar(Caminho(Campos(0)))
                Dim Pdf = Path.Combine(PastaIni("DANFE", "PathPDF", "PDF"), Chave(Doc) & "-nfe.pdf")
                Danfe(Doc).SalvarPdf(Pdf)
                Return "OK: Arquivo criado em: " & Pdf
            Case "IMPRIMIREVENTO"
                Dim Arquivo = Caminho(Args)
                Evento(XDocument.Load(Arquivo)).Imprimir(Config.Ler("Impressao", "Impressora"), 1, Path.GetFileName(Arquivo))
                Return "OK: Evento impresso"
            Case "CONSULTARNFE" : Return Consultar(Digitos(Args))
        End Select
        Return "ERRO: Comando não reconhecido: NFE." & Metodo
    End Function

    ''' <summary>The signing certificate: [Certificado] NumeroSerie, else the latest one with its key in the user's store.</summary>
    Public Function Certificado() As X509Certificate2
        Dim Serie = Config.Ler("Certificado", "NumeroSerie")
        Dim Loja As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        Loja.Open(OpenFlags.ReadOnly)
        Try
            Return Loja.Certificates.Cast(Of X509Certificate2)().Where(Function(c) c.HasPrivateKey AndAlso (Serie = "" OrElse String.Equals(c.SerialNumber, Serie, StringComparison.OrdinalIgnoreCase))).OrderByDescending(Function(c) c.NotAfter).FirstOrDefault()
        Finally
            Loja.Close()
        End Try
    End Function

    Private Function Carregar(ByVal Arquivo As String) As XDocument
        If Not File.Exists(Arquivo) Then Throw New FileNotFoundException("Arquivo não encontrado: " & Arquivo)
        Return XDocument.Load(Arquivo)
    End Function

    Private Function Chave(ByVal Doc As XDocument) As String
        Return Doc.Descendants(Ns + "infNFe").First().Attribute("Id").Value.Substring(3)
    End Function

    Private Function V(ByVal e As XElement, ByVal Nome As String) As String
        Dim x = e?.Descendants(Ns + Nome).FirstOrDefault()
        Return If(x Is Nothing, "", x.Value)
    End Function

    ' The PDV writes its dates as pt-BR text (Now & "").
    Private Function Data(ByVal Texto As String) As DateTimeOffset
        Dim d As DateTimeOffset
        For Each c In {New CultureInfo("pt-BR"), CultureInfo.CurrentCulture, CultureInfo.InvariantCulture}
            If DateTimeOffset.TryParse(Texto, c, DateTimeStyles.AssumeLocal, d) Then Return d
        Next
        Return DateTimeOffset.Now
    End Function

    ''' <summary>Elements with a value only: the INI leaves many keys empty.</summary>
    Private Function Campos(ByVal Ini As Ini, ByVal Secao As String, ParamArray Nomes() As String) As IEnumerable(Of XElement)
        Return Nomes.Where(Function(n) Ini.Ler(Secao, n) <> "").Select(Function(n) New XElement(Ns + n, Ini.Ler(Secao, n)))
    End Function

    Private Function Valor(ByVal Ini As Ini, ByVal Secao As String, ByVal Nome As String, Optional ByVal Casas As Integer = 2) As XElement
        Return New XElement(Ns + Nome, Dec(Num(Ini.Ler(Secao, Nome)), Casas))
    End Function

    Private Function CriarNFe(ByVal Arquivo As String) As String
        If Not File.Exists(Arquivo) Then Return "ERRO: Arquivo não encontrado: " & Arquivo
        Dim Ini As New Ini(Arquivo)
        Const Id = "Identificacao", Em = "emitente", De = "destinatario"
        Dim Emissao = Data(Ini.Ler(Id, "dhEmi", Ini.Ler(Id, "Emissao")))
        Dim CnpjEmit = Digitos(Ini.Ler(Em, "CNPJCPF", Ini.Ler(Em, "CNPJ")))
        Dim cMunFG = Ini.Ler(Id, "cMunFG", Ini.Ler(Em, "cMunFG", Ini.Ler(Em, "cMun")))
        Dim cUF = Ini.Ler(Id, "cUF", Ini.Ler(Em, "cUF", If(cMunFG.Length >= 2, Left(cMunFG, 2), CodigoUF(Ini.Ler(Em, "UF")))))
        Dim Modelo = Ini.Ler(Id, "Mod", Ini.Ler(Id, "modelo", "65"))
        Dim Serie = CInt(Val(Ini.Ler(Id, "serie", "1")))
        Dim nNF = CLng(Val(Ini.Ler(Id, "nNF", Ini.Ler(Id, "Numero"))))
        Dim tpEmis = Ini.Ler(Id, "tpEmis", "1")
        Dim cNF = Right(New String("0"c, 8) & Digitos(Ini.Ler(Id, "cNF", Ini.Ler(Id, "Codigo"))), 8)
        If cUF.Length <> 2 OrElse CnpjEmit.Length = 0 OrElse nNF <= 0 Then Return "ERRO: Dados de identificação incompletos (cUF, CNPJ do emitente, nNF)"
        Dim Base = cUF & Emissao.ToString("yyMM") & Right(New String("0"c, 14) & CnpjEmit, 14) & Right("0" & Modelo, 2) & Serie.ToString("000") & nNF.ToString("000000000") & tpEmis & cNF
        Dim ChaveNFe = Base & Modulo11(Base)
        Dim tpAmb = Ini.Ler(Id, "tpAmb", "2")

        Dim Ide As New XElement(Ns + "ide", New XElement(Ns + "cUF", cUF), New XElement(Ns + "cNF", cNF), New XElement(Ns + "natOp", Ini.Ler(Id, "natOp", "VENDA")),
            New XElement(Ns + "mod", Modelo), New XElement(Ns + "serie", Serie), New XElement(Ns + "nNF", nNF), New XElement(Ns + "dhEmi", Emissao.ToString("yyyy-MM-ddTHH:mm:sszzz")),
            New XElement(Ns + "tpNF", Ini.Ler(Id, "tpNF", "1")), New XElement(Ns + "idDest", Ini.Ler(Id, "idDest", "1")), New XElement(Ns + "cMunFG", cMunFG),
            New XElement(Ns + "tpImp", Ini.Ler(Id, "tpImp", "4")), New XElement(Ns + "tpEmis", tpEmis), New XElement(Ns + "cDV", Right(ChaveNFe, 1)), New XElement(Ns + "tpAmb", tpAmb),
            New XElement(Ns + "finNFe", Ini.Ler(Id, "finNFe", "1")), New XElement(Ns + "indFinal", Ini.Ler(Id, "indFinal", "1")), New XElement(Ns + "indPres", Ini.Ler(Id, "indPres", "1")),
            New XElement(Ns + "procEmi", Ini.Ler(Id, "procEmi", "0")), New XElement(Ns + "verProc", Ini.Ler(Id, "verProc", "1.0")))
        If tpEmis = "9" Then Ide.Add(New XElement(Ns + "dhCont", Data(Ini.Ler(Id, "dhCont")).ToString("yyyy-MM-ddTHH:mm:sszzz")), New XElement(Ns + "xJust", Ini.Ler(Id, "xJust")))

        Dim Emit As New XElement(Ns + "emit", New XElement(Ns + If(CnpjEmit.Length = 11, "CPF", "CNPJ"), CnpjEmit), Campos(Ini, Em, "xNome", "xFant"),
            New XElement(Ns + "enderEmit", Campos(Ini, Em, "xLgr", "nro", "xCpl", "xBairro", "cMun", "xMun", "UF", "CEP", "cPais", "xPais", "fone")),
            Campos(Ini, Em, "IE", "IEST", "IM", "CNAE", "CRT"))

        Dim Infe As New XElement(Ns + "infNFe", New XAttribute("Id", "NFe" & ChaveNFe), New XAttribute("versao", Ini.Ler("infNFe", "versao", "4.00")), Ide, Emit)
        Dim Doc = Digitos(Ini.Ler(De, "CNPJCPF"))
        If Doc <> "" OrElse Ini.Ler(De, "idEstrangeiro") <> "" Then
            Infe.Add(New XElement(Ns + "dest", If(Doc <> "", New XElement(Ns + If(Doc.Length = 11, "CPF", "CNPJ"), Doc), New XElement(Ns + "idEstrangeiro", Ini.Ler(De, "idEstrangeiro"))),
                Campos(Ini, De, "xNome"), New XElement(Ns + "indIEDest", Ini.Ler(De, "indIEDest", "9")), If(Ini.Ler(De, "indIEDest") = "1", Campos(Ini, De, "IE"), Nothing), Campos(Ini, De, "Email")))
        End If

        For Each s In Ini.Numeradas("Produto")
            Dim n = s.Substring(7)
            Dim Prod As New XElement(Ns + "prod", New XElement(Ns + "cProd", Ini.Ler(s, "cProd")), New XElement(Ns + "cEAN", Ini.Ler(s, "cEAN", "SEM GTIN")), New XElement(Ns + "xProd", Ini.Ler(s, "xProd")),
                New XElement(Ns + "NCM", Ini.Ler(s, "NCM", "00")), Campos(Ini, s, "CEST", "cBenef", "EXTIPI"), New XElement(Ns + "CFOP", Ini.Ler(s, "CFOP")), New XElement(Ns + "uCom", Ini.Ler(s, "uCom", "UN")),
                Valor(Ini, s, "qCom", 4), Valor(Ini, s, "vUnCom", 4), Valor(Ini, s, "vProd"), New XElement(Ns + "cEANTrib", Ini.Ler(s, "cEANTrib", "SEM GTIN")),
                New XElement(Ns + "uTrib", Ini.Ler(s, "uTrib", Ini.Ler(s, "uCom", "UN"))), Valor(Ini, s, "qTrib", 4), Valor(Ini, s, "vUnTrib", 4),
                {"vFrete", "vSeg", "vDesc", "vOutro"}.Where(Function(c) Num(Ini.Ler(s, c)) > 0).Select(Function(c) Valor(Ini, s, c)), New XElement(Ns + "indTot", Ini.Ler(s, "indTot", "1")))
            Dim Icms = "ICMS" & n
            Dim Csosn = Ini.Ler(Icms, "CSOSN")
            Dim GrupoIcms = If(Csosn <> "", New XElement(Ns + ("ICMSSN" & If(Csosn = "103" OrElse Csosn = "300" OrElse Csosn = "400", "102", Csosn)), New XElement(Ns + "orig", Ini.Ler(Icms, "orig", "0")), New XElement(Ns + "CSOSN", Csosn)),
                New XElement(Ns + ("ICMS" & Ini.Ler(Icms, "CST", "41")), New XElement(Ns + "orig", Ini.Ler(Icms, "orig", "0")), New XElement(Ns + "CST", Ini.Ler(Icms, "CST", "41")),
                    If(Ini.Ler(Icms, "vBC") <> "", {New XElement(Ns + "modBC", Ini.Ler(Icms, "modBC", "3")), Valor(Ini, Icms, "vBC"), Valor(Ini, Icms, "pICMS", 4), Valor(Ini, Icms, "vICMS")}, Nothing)))
            Infe.Add(New XElement(Ns + "det", New XAttribute("nItem", CInt(n)), Prod,
                New XElement(Ns + "imposto", Valor(Ini, s, "vTotTrib"), New XElement(Ns + "ICMS", GrupoIcms), Contribuicao(Ini, "PIS", n), Contribuicao(Ini, "COFINS", n)),
                Campos(Ini, s, "infAdProd")))
        Next

        Infe.Add(New XElement(Ns + "total", New XElement(Ns + "ICMSTot", {"vBC", "vICMS", "vICMSDeson", "vFCP", "vBCST", "vST", "vFCPST", "vFCPSTRet", "vProd", "vFrete", "vSeg", "vDesc", "vII", "vIPI", "vIPIDevol", "vPIS", "vCOFINS", "vOutro", "vNF", "vTotTrib"}.Select(Function(c) Valor(Ini, "total", c)))))
        Infe.Add(New XElement(Ns + "transp", New XElement(Ns + "modFrete", Ini.Ler("Transportador", "modFrete", Ini.Ler(Id, "modFrete", "9")))))
        Dim Pago As Decimal = 0
        Dim Pag As New XElement(Ns + "pag")
        For Each s In Ini.Numeradas("PAG")
            Pago += Num(Ini.Ler(s, "vPag"))
            Pag.Add(New XElement(Ns + "detPag", New XElement(Ns + "tPag", Ini.Ler(s, "tPag", "01")), Valor(Ini, s, "vPag"),
                If(Ini.Ler(s, "tpIntegra") <> "", New XElement(Ns + "card", New XElement(Ns + "tpIntegra", Ini.Ler(s, "tpIntegra")), Campos(Ini, s, "tBand", "cAut")), Nothing)))
        Next
        Dim Troco = Pago - Num(Ini.Ler("total", "vNF"))
        If Troco > 0 Then Pag.Add(New XElement(Ns + "vTroco", Dec(Troco)))
        Infe.Add(Pag)
        If Ini.Ler("DadosAdicionais", "infCpl") <> "" OrElse Ini.Ler("DadosAdicionais", "infAdFisco") <> "" Then Infe.Add(New XElement(Ns + "infAdic", Campos(Ini, "DadosAdicionais", "infAdFisco", "infCpl")))

        ' QR code (version 2, on-line emission): key|2|tpAmb|CSC id|SHA-1 of those fields and the CSC.
        Dim IdToken = CInt(Val(Config.Ler("NFCe", "IdToken", "1"))).ToString()
        Dim Parametros = ChaveNFe & "|2|" & tpAmb & "|" & IdToken
        ' The QR code and consultation URLs always point to São Paulo's NFC-e portal, whatever cUF
        ' or the emitter's UF says. In the real NFC-e, each state publishes its own QR code and
        ' consultation addresses, so a note from another state gets links here that the real
        ' service would not produce.
        Dim Url = "https://www." & If(tpAmb = "2", "homologacao.", "") & "nfce.fazenda.sp.gov.br/"
        Dim Supl As New XElement(Ns + "infNFeSupl", New XElement(Ns + "qrCode", Url & "qrcode?p=" & Parametros & "|" & Sha1Hex(Parametros & Config.Ler("NFCe", "Token"))), New XElement(Ns + "urlChave", Url & "consulta"))

        Dim Saida = Path.Combine(PastaIni("Geral", "PathSalvar", "Logs"), ChaveNFe & "-nfe.xml")
        Dim NFeDoc As New XDocument(New XElement(Ns + "NFe", Infe, Supl))
        NFeDoc.Save(Saida, SaveOptions.DisableFormatting)
        Return "OK: " & Saida
    End Function

    ''' <summary>IBGE code of a state (the first two digits of the access key).</summary>
    Private Function CodigoUF(ByVal UF As String) As String
        Dim Siglas = "RO11AC12AM13RR14PA15AP16TO17MA21PI22CE23RN24PB25PE26AL27SE28BA29MG31ES32RJ33SP35PR41SC42RS43MS50MT51GO52DF53"
        Dim i = If(UF.Length = 2, Siglas.IndexOf(UF.ToUpperInvariant()), -1)
        Return If(i >= 0 AndAlso i Mod 4 = 0, Siglas.Substring(i + 2, 2), "")
    End Function

    Private Function Contribuicao(ByVal Ini As Ini, ByVal Tributo As String, ByVal n As String) As XElement
        Dim s = Tributo & n
        Dim Cst = Ini.Ler(s, "CST", "49")
        ' Every CST other than 01, 02 and 04 to 09 falls into the Outr group here, including 03.
        ' The NF-e layout has a separate quantity-based group (PISQtde / COFINSQtde) for CST 03,
        ' which this stub never emits.
        Dim Grupo = If(Cst = "01" OrElse Cst = "02", "Aliq", If(Cst >= "04" AndAlso Cst <= "09", "NT", "Outr"))
        Dim Conteudo As New XElement(Ns + (Tributo & Grupo), New XElement(Ns + "CST", Cst))
        If Grupo <> "NT" Then Conteudo.Add(Valor(Ini, s, "vBC"), Valor(Ini, s, "p" & Tributo, 4), Valor(Ini, s, "v" & Tributo))
        Return New XElement(Ns + Tributo, Conteudo)
    End Function

    Private Function Sha1Hex(ByVal Texto As String) As String
        Using h = SHA1.Create()
            Return String.Concat(h.ComputeHash(System.Text.Encoding.UTF8.GetBytes(Texto)).Select(Function(b) b.ToString("X2")))
        End Using
    End Function

    ''' <summary>Enveloped XML signature of infNFe (RSA-SHA1, C14N), as the NF-e layout asks.</summary>
    Private Function Assinar(ByVal Doc As XDocument) As String
        Dim Cert = Certificado()
        If Cert Is Nothing Then Return "Certificado não encontrado"
        Dim Xml As New XmlDocument With {.PreserveWhitespace = True}
        Xml.LoadXml(Doc.ToString(SaveOptions.DisableFormatting))
        Dim NFeNo = CType(Xml.GetElementsByTagName("NFe", Ns.NamespaceName)(0), XmlElement)
        For Each Velha In NFeNo.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl).Cast(Of XmlNode).ToList()
            Velha.ParentNode.RemoveChild(Velha)
        Next
        Dim Infe = CType(NFeNo.GetElementsByTagName("infNFe", Ns.NamespaceName)(0), XmlElement)
        Dim Assinado As New SignedXml(Xml) With {.SigningKey = Cert.PrivateKey}
        Assinado.SignedInfo.SignatureMethod = SignedXml.XmlDsigRSASHA1Url
        Assinado.SignedInfo.CanonicalizationMethod = SignedXml.XmlDsigC14NTransformUrl
        Dim Ref As New Reference("#" & Infe.GetAttribute("Id")) With {.DigestMethod = SignedXml.XmlDsigSHA1Url}
        Ref.AddTransform(New XmlDsigEnvelopedSignatureTransform())
        Ref.AddTransform(New XmlDsigC14NTransform())
        Assinado.AddReference(Ref)
        Dim Info As New KeyInfo
        Info.AddClause(New KeyInfoX509Data(Cert))
        Assinado.KeyInfo = Info
        Assinado.ComputeSignature()
        NFeNo.AppendChild(Xml.ImportNode(Assinado.GetXml(), True))
        Dim Novo = XDocument.Parse(Xml.OuterXml)
        Doc.ReplaceNodes(Novo.Root)
        Return ""
    End Function

    Private Function AssinaturaConfere(ByVal Doc As XDocument) As Boolean
        Dim Xml As New XmlDocument With {.PreserveWhitespace = True}
        Xml.LoadXml(Doc.ToString(SaveOptions.DisableFormatting))
        Dim Sig = Xml.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)
        If Sig.Count = 0 Then Return False
        Dim Conferir As New SignedXml(Xml)
        Conferir.LoadXml(CType(Sig(0), XmlElement))
        Return Conferir.CheckSignature()
    End Function

    ''' <summary>The rules the monitor checks before sending: key, emitter, items, payments, signature.</summary>
    Private Function Validar(ByVal Doc As XDocument) As List(Of String)
        ' ValidarNFe here checks only this short list of rules and never validates against the
        ' NF-e XSD schemas, which ACBrMonitor does. A file that passes here can still fail schema
        ' validation. The signature is only checked for presence at this point; whether it
        ' verifies is left to Enviar.
        Dim Erros As New List(Of String)
        Dim Infe = Doc.Descendants(Ns + "infNFe").FirstOrDefault()
        If Infe Is Nothing Then
            Erros.Add("infNFe ausente")
            Return Erros
        End If
        Dim ChaveNFe = Chave(Doc)
        If ChaveNFe.Length <> 44 OrElse Modulo11(ChaveNFe.Substring(0, 43)).ToString() <> ChaveNFe.Substring(43) Then Erros.Add("Chave de acesso inválida: " & ChaveNFe)
        If Not CnpjValido(V(Infe.Element(Ns + "emit"), "CNPJ")) Then Erros.Add("CNPJ do emitente inválido")
        If Not Infe.Elements(Ns + "det").Any() Then Erros.Add("Nenhum item informado")
        For Each d In Infe.Elements(Ns + "det")
            Dim NCM = V(d, "NCM")
            If NCM <> "00" AndAlso (NCM.Length <> 8 OrElse Digitos(NCM) <> NCM) Then Erros.Add("Item " & d.Attribute("nItem").Value & ": NCM inválido (" & NCM & ")")
            If Digitos(V(d, "CFOP")).Length <> 4 Then Erros.Add("Item " & d.Attribute("nItem").Value & ": CFOP inválido")
        Next
        If Not Infe.Descendants(Ns + "detPag").Any() Then Erros.Add("Grupo de pagamento ausente")
        If Not Doc.Descendants(XName.Get("Signature", SignedXml.XmlDsigNamespaceUrl)).Any() Then Erros.Add("XML não assinado")
        Return Erros
    End Function

    ''' <summary>
    ''' The authorisation service: the rejections it computes (signature, duplicate key, consumer
    ''' CPF/CNPJ, item total), else cStat 100 with a protocol, and the nfeProc written in
    ''' PathNFe. Reply sections [ENVIO], [RETORNO], [NFE(nNF)].
    ''' </summary>
    Private Function Enviar(ByVal Arquivo As String, ByVal AssinarAntes As Boolean) As String
        Dim Doc = Carregar(Arquivo)
        If AssinarAntes AndAlso Not Doc.Descendants(XName.Get("Signature", SignedXml.XmlDsigNamespaceUrl)).Any() Then
            Dim Erro = Assinar(Doc)
            If Erro <> "" Then Return "ERRO: " & Erro
            Doc.Save(Arquivo, SaveOptions.DisableFormatting)
        End If
        Dim Erros = Validar(Doc)
        If Erros.Count > 0 Then Return "ERRO: " & String.Join(vbCrLf, Erros)
        Dim Infe = Doc.Descendants(Ns + "infNFe").First()
        Dim ChaveNFe = Chave(Doc)
        Dim cUF = ChaveNFe.Substring(0, 2)
        Dim tpAmb = V(Infe, "tpAmb")
        Dim Autorizadas = PastaIni("Arquivos", "PathNFe", "RespostasDanfe/Autorizadas")
        Dim Autorizado = Path.Combine(Autorizadas, ChaveNFe & "-nfe.xml")
        Dim Agora = DateTimeOffset.Now.ToString("yyyy-MM-ddTHH:mm:sszzz")
        Dim Recibo = cUF & "0" & ProximoNumero("recibos").ToString("000000000000")

        Dim Dest = Infe.Element(Ns + "dest")
        Dim Itens = Infe.Elements(Ns + "det").Sum(Function(d) Num(V(d.Element(Ns + "prod"), "vProd")))
        Dim Tot = Infe.Element(Ns + "total").Element(Ns + "ICMSTot")
        Dim CStat = "100", XMotivo = "Autorizado o uso da NF-e"
        ' Only these five rejections are computed, checked in this order, and the first one that
        ' matches wins. The real SEFAZ authorisation service applies many more schema and business
        ' rules. For example, a note whose item vProd values sum to 10.00 while ICMSTot vProd says
        ' 10.01 gets cStat 564 here only if its signature verifies, no authorised file exists for
        ' its key, and any consumer CPF or CNPJ passes its check digits.
        If Not AssinaturaConfere(Doc) Then
            CStat = "297" : XMotivo = "Rejeicao: Assinatura difere do calculado"
        ElseIf File.Exists(Autorizado) Then
            CStat = "204" : XMotivo = "Rejeicao: Duplicidade de NF-e"
        ElseIf Dest?.Element(Ns + "CPF") IsNot Nothing AndAlso Not CpfValido(V(Dest, "CPF")) Then
            CStat = "237" : XMotivo = "Rejeicao: CPF do destinatario invalido"
        ElseIf Dest?.Element(Ns + "CNPJ") IsNot Nothing AndAlso Not CnpjValido(V(Dest, "CNPJ")) Then
            CStat = "208" : XMotivo = "Rejeicao: CNPJ do destinatario invalido"
        ElseIf Itens <> Num(V(Tot, "vProd")) Then
            CStat = "564" : XMotivo = "Rejeicao: Total do Produto / Servico difere do somatorio dos itens"
        End If

        Dim r As New System.Text.StringBuilder
        r.AppendLine("OK: Lote recebido com sucesso")
        r.AppendLine("[ENVIO]").AppendLine("Versao=4.00").AppendLine("TpAmb=" & tpAmb).AppendLine("VerAplic=" & VerAplic).AppendLine("CStat=103").AppendLine("XMotivo=Lote recebido com sucesso")
        r.AppendLine("CUF=" & cUF).AppendLine("NRec=" & Recibo).AppendLine("DhRecbto=" & Agora).AppendLine("TMed=1")
        r.AppendLine("[RETORNO]").AppendLine("Versao=4.00").AppendLine("TpAmb=" & tpAmb).AppendLine("VerAplic=" & VerAplic).AppendLine("NRec=" & Recibo).AppendLine("CStat=104").AppendLine("XMotivo=Lote processado").AppendLine("CUF=" & cUF)
        r.AppendLine("[NFE" & CLng(V(Infe, "nNF")) & "]").AppendLine("Versao=4.00").AppendLine("TpAmb=" & tpAmb).AppendLine("VerAplic=" & VerAplic).AppendLine("CStat=" & CStat).AppendLine("XMotivo=" & XMotivo)
        r.AppendLine("CUF=" & cUF).AppendLine("ChNFe=" & ChaveNFe).AppendLine("DhRecbto=" & Agora)
        Dim DigVal = Doc.Descendants(XName.Get("DigestValue", SignedXml.XmlDsigNamespaceUrl)).First().Value
        If CStat = "100" Then
            ' The protocol number is built locally from cUF, the current year and a local counter.
            ' The receipt number is built the same way from its own counter. At SEFAZ both are
            ' issued by the service, so these numbers mean nothing outside this stub.
            Dim Protocolo = "1" & cUF & Now.ToString("yy") & ProximoNumero("protocolos").ToString("0000000000")
            r.AppendLine("NProt=" & Protocolo)
            Dim Proc As New XDocument(New XElement(Ns + "nfeProc", New XAttribute("versao", "4.00"), Doc.Root,
                New XElement(Ns + "protNFe", New XAttribute("versao", "4.00"), New XElement(Ns + "infProt", New XElement(Ns + "tpAmb", tpAmb), New XElement(Ns + "verAplic", VerAplic),
                    New XElement(Ns + "chNFe", ChaveNFe), New XElement(Ns + "dhRecbto", Agora), New XElement(Ns + "nProt", Protocolo), New XElement(Ns + "digVal", DigVal),
                    New XElement(Ns + "cStat", CStat), New XElement(Ns + "xMotivo", XMotivo)))))
            ' Only an authorised note is written out. On a rejection, the reply still carries
            ' [ENVIO] with cStat 103, [RETORNO] with cStat 104, and the rejection in the [NFE]
            ' section, but no nfeProc file is created.
            Proc.Save(Autorizado, SaveOptions.DisableFormatting)
        End If
        r.AppendLine("DigVal=" & DigVal)
        Return r.ToString()
    End Function

    Private Function Consultar(ByVal ChaveNFe As String) As String
        Dim Arquivo = Path.Combine(PastaIni("Arquivos", "PathNFe", "RespostasDanfe/Autorizadas"), ChaveNFe & "-nfe.xml")
        Dim r As New System.Text.StringBuilder
        ' The consultation looks only at the local authorised file under PathNFe. Any key without
        ' such a file answers cStat 217 ("not in the database"), even if the note was authorised
        ' elsewhere. SEFAZ would answer from its own records, including for rejected and cancelled
        ' notes.
        Dim Prot = If(File.Exists(Arquivo), XDocument.Load(Arquivo).Descendants(Ns + "infProt").FirstOrDefault(), Nothing)
        r.AppendLine("OK: " & If(Prot Is Nothing, "Rejeicao: NF-e nao consta na base de dados da SEFAZ", V(Prot, "xMotivo")))
        r.AppendLine("[CONSULTA]").AppendLine("Versao=4.00").AppendLine("VerAplic=" & VerAplic)
        If Prot Is Nothing Then
            r.AppendLine("CStat=217").AppendLine("XMotivo=Rejeicao: NF-e nao consta na base de dados da SEFAZ")
        Else
            r.AppendLine("TpAmb=" & V(Prot, "tpAmb")).AppendLine("CStat=" & V(Prot, "cStat")).AppendLine("XMotivo=" & V(Prot, "xMotivo")).AppendLine("DhRecbto=" & V(Prot, "dhRecbto")).AppendLine("NProt=" & V(Prot, "nProt")).AppendLine("DigVal=" & V(Prot, "digVal"))
        End If
        r.AppendLine("CUF=" & Left(ChaveNFe, 2)).AppendLine("ChNFe=" & ChaveNFe)
        Return r.ToString()
    End Function

    Private Function Grupos(ByVal Chave As String) As String
        Return String.Join(" ", Enumerable.Range(0, (Chave.Length + 3) \ 4).Select(Function(i) Chave.Substring(i * 4, Math.Min(4, Chave.Length - i * 4))))
    End Function

    ''' <summary>DANFE NFC-e: emitter, items, totals, payments, key, consumer, protocol and QR code.</summary>
    Private Function Danfe(ByVal Doc As XDocument) As Documento
        Dim Infe = Doc.Descendants(Ns + "infNFe").First()
        Dim Emit = Infe.Element(Ns + "emit")
        Dim d As New Documento
        d.Texto(V(Emit, "xNome"), True, True)
        d.Texto("CNPJ: " & V(Emit, "CNPJ") & "  IE: " & V(Emit, "IE"), True)
        d.Texto(V(Emit, "xLgr") & ", " & V(Emit, "nro") & " - " & V(Emit, "xBairro") & " - " & V(Emit, "xMun") & "/" & V(Emit, "UF"), True)
        d.Traco()
        d.Texto("Documento Auxiliar da Nota Fiscal de Consumidor Eletrônica", True, True)
        d.Traco()
        d.Texto("Código  Descrição  Qtde  UN  Vl.Unit  Vl.Total", False, True)
        For Each Det In Infe.Elements(Ns + "det")
            Dim p = Det.Element(Ns + "prod")
            d.Texto(V(p, "cProd") & " " & V(p, "xProd"))
            d.Par("  " & Num(V(p, "qCom")).ToString("0.###", CultureInfo.InvariantCulture) & " " & V(p, "uCom") & " x " & V(p, "vUnCom"), Dec(Num(V(p, "vProd"))))
        Next
        d.Traco()
        Dim Tot = Infe.Element(Ns + "total")
        d.Par("Qtde. total de itens", Infe.Elements(Ns + "det").Count.ToString())
        d.Par("Valor total R$", Dec(Num(V(Tot, "vProd"))))
        If Num(V(Tot, "vDesc")) > 0 Then d.Par("Desconto R$", Dec(Num(V(Tot, "vDesc"))))
        d.Par("Valor a Pagar R$", Dec(Num(V(Tot, "vNF"))), True)
        d.Par("FORMA PAGAMENTO", "VALOR PAGO R$")
        For Each Pg In Infe.Descendants(Ns + "detPag")
            d.Par(FormaPagamento(V(Pg, "tPag")), Dec(Num(V(Pg, "vPag"))))
        Next
        If V(Infe, "vTroco") <> "" Then d.Par("Troco R$", Dec(Num(V(Infe, "vTroco"))))
        d.Traco()
        d.Texto("Consulte pela Chave de Acesso em", True, True)
        d.Texto(V(Doc.Root, "urlChave"), True)
        d.Texto(Grupos(Chave(Doc)), True)
        d.Traco()
        Dim Dest = Infe.Element(Ns + "dest")
        d.Texto(If(Dest Is Nothing, "CONSUMIDOR NÃO IDENTIFICADO", "CONSUMIDOR - " & If(V(Dest, "CPF") <> "", "CPF " & V(Dest, "CPF"), "CNPJ " & V(Dest, "CNPJ")) & " " & V(Dest, "xNome")), True, True)
        d.Texto("NFC-e nº " & CLng(V(Infe, "nNF")).ToString("000000000") & " Série " & CInt(V(Infe, "serie")).ToString("000") & " " & Data(V(Infe, "dhEmi")).ToString("dd/MM/yyyy HH:mm:ss"), True, True)
        Dim Prot = Doc.Descendants(Ns + "infProt").FirstOrDefault()
        If Prot IsNot Nothing Then
            d.Texto("Protocolo de autorização: " & V(Prot, "nProt"), True)
            d.Texto("Data de autorização: " & Data(V(Prot, "dhRecbto")).ToString("dd/MM/yyyy HH:mm:ss"), True)
        End If
        If V(Infe, "tpAmb") = "2" Then d.Texto("EMITIDA EM AMBIENTE DE HOMOLOGAÇÃO - SEM VALOR FISCAL", True, True)
        If V(Infe, "tpEmis") = "9" Then d.Texto("EMITIDA EM CONTINGÊNCIA", True, True)
        d.QRCode(V(Doc.Root, "qrCode"))
        If Num(V(Tot, "vTotTrib")) > 0 Then d.Texto("Tributos Totais Incidentes (Lei Federal 12.741/2012): R$ " & Dec(Num(V(Tot, "vTotTrib"))), True)
        If V(Infe, "infCpl") <> "" Then d.Texto(V(Infe, "infCpl"))
        Return d
    End Function

    Public Function FormaPagamento(ByVal Codigo As String) As String
        Select Case Codigo
            Case "01" : Return "Dinheiro"
            Case "02" : Return "Cheque"
            Case "03" : Return "Cartão de Crédito"
            Case "04" : Return "Cartão de Débito"
            Case "05" : Return "Crédito Loja"
            Case "10" : Return "Vale Alimentação"
            Case "11" : Return "Vale Refeição"
            Case "15" : Return "Boleto Bancário"
            Case "16" : Return "Depósito Bancário"
            Case "17" : Return "PIX"
            Case "18" : Return "Transferência bancária"
            Case "20" : Return "PIX Estático"
            Case "90" : Return "Sem pagamento"
        End Select
        Return "Outros"
    End Function

    ''' <summary>An event XML (cancellation and others): its fields as they stand.</summary>
    Private Function Evento(ByVal Doc As XDocument) As Documento
        Dim d As New Documento
        Dim Inf = Doc.Descendants().FirstOrDefault(Function(e) e.Name.LocalName = "infEvento")
        If Inf Is Nothing Then Throw New InvalidDataException("XML de evento inválido")
        d.Texto("EVENTO " & Inf.Descendants().FirstOrDefault(Function(e) e.Name.LocalName = "descEvento")?.Value, True, True)
        d.Traco()
        For Each e In Inf.Descendants().Where(Function(x) Not x.HasElements)
            d.Texto(e.Name.LocalName & ": " & e.Value)
        Next
        Dim Ret = Doc.Descendants().Where(Function(e) e.Name.LocalName = "infEvento").Skip(1).FirstOrDefault()
        If Ret IsNot Nothing Then
            d.Traco()
            For Each e In Ret.Elements()
                d.Texto(e.Name.LocalName & ": " & e.Value)
            Next
        End If
        Return d
    End Function
End Module
