' Builds the text of an electronic invoice as INI-style sections and saves it to a text file named
' after the invoice number. ExportaSimplesINI loads the company, invoice header, invoice items and
' state record, then appends everything to the shared ws_linha in this order: header, issuer,
' recipient, a block of product and tax sections for each item, totals, carrier, payments,
' additional data, and the optional export and technical-contact sections. Cliente, Endereço,
' ws_cpf, Modelo, Contingencia, Decimais and ListadePedidos are read but not loaded here, so they
' must already hold the sale being exported. Many choices depend on settings read through
' CaixaModulo.Fu_le_Meuini. Notes gathered in PdvModulo.Obs and ws_ObsIcmsRed end up in the infCpl
' line, and the outcome of the write is reported through ws_erro and message boxes.
Imports System.Drawing.Printing
Imports System.Data.Odbc
Imports System.Threading
Imports Pdv.numero_por_extenso
Imports System.Xml.Serialization
Imports MessagingToolkit.QRCode.Codec
Imports Pdv.Controller
Imports System.ServiceProcess

Namespace Pdv
Partial Public Class NFCe_Gerenciador
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the invoice number as text and returns no value. A failed lookup, a missing product or
    ''' a blank NCM shows a message box and leaves through Exit Function before any file is written.
    ''' Those early exits leave ws_erro untouched, because only the final write sets it.
    ''' </summary>
    Function ExportaSimplesINI(ByVal NúmeroDaNota As String)
        Dim EstInscr As String
        Dim WsAmb As String
        Dim ws_indPag As String
        ' Credit percentage from the NotaFiscal/RPA setting, reread for each item and used for
        ' CSOSN 101 and 201 credits; it stays 0 while the setting is blank.
        Dim ws_percrpa As Decimal
        Dim ws_cst As String
        Dim ws_cfop As String
        Dim ws_ImpProdPis As String
        Dim ws_dadosadicionais As String = ""
        Dim ws_ImpProdCofins As String
        Dim ws_finnfe As Integer
        ' Running sum of the per-item RPA credits computed for CSOSN 101 and 201 items.
        Dim ws_lctoIcms As Decimal
        Dim Cod_Prod As String
        Dim ws_cbarra As String
        Dim ws_TelCliente As String
        Dim ws_AliquotaInterna As Decimal
        Dim ws_TotalNota As Decimal
        Dim ws_TotalDoIcmsParaExp As Decimal
        Dim i As Integer

        ' PdvModulo.Obs is module-level and collects service-fee lines and tax notes that end up
        ' in infCpl, so clearing it first keeps an earlier invoice's notes out of this one.
        PdvModulo.Obs = ""
        Empresa = OEmpresa.ConsultarEmpresaPorCódigo(CaixaModulo.CódigoDaEmpresa)
        ' The invoice header supplies totals, freight, discount and dates; without it nothing is
        ' built.
        Fatura = oFatura.ConsultarFaturaPorNúmero(NúmeroDaNota)
        If Fatura Is Nothing Then
            MsgBox("Nota Fiscal Não Localizada.", MsgBoxStyle.Critical)
            Exit Function
        End If

        ' Items are fetched by the same number plus ModuloGeral.tipo. A Nothing result stops the
        ' export, while an empty list passes through and produces no product sections.
        ListaItensNota = oListaItensNota.ConsultarItensNota(NúmeroDaNota, ModuloGeral.tipo)

        If ListaItensNota Is Nothing Then
            MsgBox("Erro Durante Leitura dos Itens da Nota.")
            Exit Function
        End If
        ' The state record chosen by the invoice's state code supplies IEST, the internal ICMS
        ' rate used in the Obs note, the ST rate and the FCP percentage.
        Estado = oEstados.ConsultarEstadoPorsigla(Fatura.Estado)
        CaixaModulo.WS_Opção = ""

        Dim ws_NumeroDeSerie As Integer
        ' The series comes from NotaFiscal/SerieNfe when filled and defaults to 1; a filled but
        ' non-numeric value makes the implicit conversion to Integer throw.
        If CaixaModulo.Fu_le_Meuini("notafiscal", "SerieNfe", 10).Trim <> "" Then
            ws_NumeroDeSerie = CaixaModulo.Fu_le_Meuini("notafiscal", "SerieNfe", 10).Trim
        Else
            ws_NumeroDeSerie = 1
        End If

        '--------------------------------------------------------------------------------------IP=
        IndPres = "1"
        '--------------------------------------------------------------------------------------EstInscr=
        EstInscr = Estado.IEST.Trim
        '--------------------------------------------------------------------------------------Ambiente
        If UCase(Trim(CaixaModulo.Fu_le_Meuini("notafiscal", "Homologacao", 3))) = "S" Then
            WsAmb = "2"
        Else
            WsAmb = "1"
        End If
        '--------------------------------------------------------------------------------------Id destino=
        IdDest = "1"
        ' IndFinal and tipo are fixed and go straight into the header; IdDest, set just above, is
        ' not changed again in this method, so its later tests compare against "1".
        IndFinal = "1"
        tipo = "1"
        IndIEDest = "9"

        Dim descriçao As String

        ' Both PIS and COFINS percentages are read only when Produtos/pis is filled, so a cofins
        ' value with an empty pis key leaves both at 0.
        If Trim(CaixaModulo.Fu_le_Meuini("Produtos", "pis", 10)) <> "" Then
            PercPis = Trim(CaixaModulo.Fu_le_Meuini("Produtos", "pis", 10))
            PercCofins = Trim(CaixaModulo.Fu_le_Meuini("Produtos", "cofins", 10))
        Else
            PercPis = 0
            PercCofins = 0
        End If
        ' The RPA percentage is copied into PdvModulo.ws_percRpa; the copy used for the item
        ' credits is ws_percrpa, which is reread inside the loop.
        If Trim(CaixaModulo.Fu_le_Meuini("NotaFiscal", "RPA", 5)) <> "" Then
            PdvModulo.ws_percRpa = CaixaModulo.Fu_le_Meuini("NotaFiscal", "RPA", 5)
        End If

        ' Written as versao in [infNFe] and as verProc in [Identificacao].
        Dim ws_versao = "4.00"
        Dim ws_verProc = "2.0"
        Dim ws_total As Decimal
        Dim ws_frete As Decimal
        Dim ws_descontodaNota As Decimal
        Dim ws_calcbasedeICMS As Decimal

        ws_frete = 0.0
        ws_total = 0.0
        ws_descontodaNota = Fatura.Desconto
        ' Takes the first four characters of the digits that RetornaNúmero returns for the
        ' invoice's nature text; each item later replaces ws_cfop with its own CFOP before it is
        ' written.
        ws_cfop = Mid(PdvModulo.RetornaNúmero(Fatura.Natureza), 1, 4)
        ws_AliquotaInterna = Estado.Icms
        ' Base = products + IPI + ST + freight - discount, passed through Format(...,"") and back
        ' to Decimal; e.g. 100 + 5 + 3 + 2 - 10 gives 100.
        ws_calcbasedeICMS = Format((Fatura.TotalProdutos + Fatura.ValorIpi + Fatura.IcmSubst + Fatura.Frete) - ws_descontodaNota, "")

        If Not IsDBNull(Trim(Empresa.Ibge)) Then
            Dim ws_Ibge As String = Trim(Empresa.Ibge)
            Dim ws_codEstado As String = Mid(Empresa.Ibge, 1, 2)
        End If

        ' Emissão and Saída are read as dd/mm/yyyy text: characters 7-10 give the year, 4-5 the
        ' month and 1-2 the day, followed by the current time of day and a -0300 offset, giving
        ' "yyyy-mm-ddT<time>-0300".
        ws_DataEmissão = Mid(Fatura.Emissão, 7, 4) & "-" & Mid(Fatura.Emissão, 4, 2) & "-" & Mid(Fatura.Emissão, 1, 2) & "T" & TimeOfDay & "-0300"
        ws_DataSaída = Mid(Fatura.Saída, 7, 4) & "-" & Mid(Fatura.Saída, 4, 2) & "-" & Mid(Fatura.Saída, 1, 2) & "T" & TimeOfDay & "-0300"

        ' Plain assignment starts ws_linha afresh for this invoice; every later line appends to
        ' it, so this must stay the first write.
        ws_linha = "[infNFe]" & vbCrLf
        ws_linha = ws_linha & "versao =" & ws_versao & vbCrLf
        ws_linha = ws_linha & vbCrLf
        ws_linha = ws_linha & "[Identificacao]" & vbCrLf
        ws_linha = ws_linha & "natOp=VENDA" & vbCrLf
        ws_linha = ws_linha & "indPag=" & ws_indPag & vbCrLf
        ws_linha = ws_linha & "Mod=" & Modelo & vbCrLf
        ' nNF is the numeric value of the six characters from position 3, and cNF is "99" plus
        ' those same characters; for "01000123", nNF is 123 and cNF is "99000123".
        ws_linha = ws_linha & "nNF=" & Val(Mid(NúmeroDaNota, 3, 6)) & vbCrLf
        ws_linha = ws_linha & "cNF=99" & Mid(NúmeroDaNota, 3, 6) & vbCrLf
        ws_linha = ws_linha & "serie=" & ws_NumeroDeSerie & vbCrLf
        ' Emissao and dhEmi use the current clock, not Fatura.Emissão, as text in the current
        ' culture's format.
        ws_linha = ws_linha & "Emissao=" & Now & vbCrLf
        ws_linha = ws_linha & "dhEmi=" & Now & vbCrLf
        ' Saida is the current date and time unless both Horasaida and AtrasarDuasHorasNaSaida are
        ' "S". Only the second key is trimmed and uppercased; Horasaida is compared exactly as
        ' returned.
        If CaixaModulo.Fu_le_Meuini("NotaFiscal", "Horasaida", 3) = "S" Then
            If CaixaModulo.Fu_le_Meuini("NotaFiscal", "AtrasarDuasHorasNaSaida", 3).Trim.ToUpper = "S" Then '-------------------   NO GOVERNO FEDERAL HORÁRIO DE BRASILIA
                ws_linha = ws_linha & "Saida=" & Now.AddHours(-2) & vbCrLf
            Else
                ws_linha = ws_linha & "Saida=" & Today & " " & TimeOfDay & vbCrLf
            End If
        Else
            ws_linha = ws_linha & "Saida=" & Today & " " & TimeOfDay & vbCrLf
        End If
        ws_linha = ws_linha & "tpNF=" & tipo & vbCrLf
        ws_linha = ws_linha & "idDest=" & IdDest & vbCrLf

        ws_finnfe = 1
        ws_linha = ws_linha & "finNFe=" & ws_finnfe & vbCrLf
        ws_linha = ws_linha & "indFinal=" & IndFinal & vbCrLf
        ' In contingency mode TpEmis is 9, with a fixed justification and the time stored under
        ' PDV/HoraContingencia; otherwise TpEmis is 1 with a blank justification and a zero time.
        If Contingencia = True Then
            ws_linha = ws_linha & "TpEmis=9" & vbCrLf
            ws_linha = ws_linha & "xjust=Instabilidade na conexao com a SEFAZ-SP " & vbCrLf
            ws_linha = ws_linha & "dhcont=" & CaixaModulo.Fu_le_Meuini("PDV", "HoraContingencia", 50) & vbCrLf
        Else
            ws_linha = ws_linha & "TpEmis=1" & vbCrLf
            ws_linha = ws_linha & "xJust=" & vbCrLf
            ws_linha = ws_linha & "dhCont=0" & vbCrLf
        End If
        ' Model "65" is written with tpImp=4; any other model gets tpImp=3.
        If Modelo = "65" Then
            ws_linha = ws_linha & "tpImp=4" & vbCrLf
        Else
            ws_linha = ws_linha & "tpImp=3" & vbCrLf
        End If
        ws_linha = ws_linha & "indPres=1" & vbCrLf
        ws_linha = ws_linha & "modFrete=9" & vbCrLf

        ws_linha = ws_linha & "procEmi=0" & vbCrLf
        ws_linha = ws_linha & "verProc=" & ws_verProc & vbCrLf

        If Contingencia = False Then
            ws_linha = ws_linha & "dhCont=0" & vbCrLf
            ws_linha = ws_linha & "xJust=" & vbCrLf
        End If


        ' tpAmb repeats the Homologacao test: "S" in any case, with spaces trimmed, gives 2, and
        ' anything else gives 1.
        If UCase(Trim(CaixaModulo.Fu_le_Meuini("notafiscal", "Homologacao", 3))) = "S" Then
            ws_linha = ws_linha & "tpAmb=2" & vbCrLf
        Else
            ws_linha = ws_linha & "tpAmb=1" & vbCrLf
        End If
        ' An invoice whose tipo is "S" gets tpNota=1; any other gets 0.
        If UCase(Trim(Fatura.tipo)) = "S" Then
            ws_linha = ws_linha & "tpNota=1" & vbCrLf
        Else
            ws_linha = ws_linha & "tpNota=0" & vbCrLf
        End If
        ws_linha = ws_linha & "indIntermed=" & vbCrLf
        ws_linha = ws_linha & " " & vbCrLf

        'Seção dados da empresa
        ws_linha = ws_linha & "[emitente] " & vbCrLf
        ' Issuer data come from Empresa. Only xNome is cut to 60 characters, and street, district
        ' and city go through SubstituiAcentos.
        ws_linha = ws_linha & "CNPJCPF=" & Empresa.cgc.Trim & vbCrLf
        ws_linha = ws_linha & "IE =" & Empresa.IEstadual.Trim & vbCrLf
        ws_linha = ws_linha & "IEST =" & EstInscr & vbCrLf
        ws_linha = ws_linha & "IM=" & vbCrLf

        ws_linha = ws_linha & "CNAE =" & vbCrLf

        ws_linha = ws_linha & "xNome=" & Mid(Empresa.m, 1, 60) & vbCrLf
        ws_linha = ws_linha & "xFant=" & Empresa.Fantasia & vbCrLf
        ws_linha = ws_linha & "CRT=" & Empresa.Regime & vbCrLf
        ws_linha = ws_linha & "xLgr=" & SubstituiAcentos(Empresa.Endereço) & vbCrLf
        ws_linha = ws_linha & "nro=" & Trim(Empresa.Numero) & vbCrLf
        ws_linha = ws_linha & "xCpl =" & Empresa.EndEntrega & vbCrLf
        ws_linha = ws_linha & "xBairro=" & SubstituiAcentos(Empresa.Bairro) & vbCrLf
        ws_linha = ws_linha & "cMun=" & Empresa.Ibge & vbCrLf
        ws_linha = ws_linha & "xMun=" & SubstituiAcentos(Empresa.Cidade) & vbCrLf
        ws_linha = ws_linha & "UF =" & Empresa.Estado & vbCrLf
        ws_linha = ws_linha & "CEP =" & Empresa.Cep & vbCrLf
        ws_linha = ws_linha & "cPais = 1058" & vbCrLf
        ws_linha = ws_linha & "xPais = BRASIL" & vbCrLf
        ws_linha = ws_linha & "cMunFG=" & Empresa.Ibge & vbCrLf
        ' cUF is the first two characters of the company's IBGE municipality code, e.g. "1234567"
        ' gives "12"; cMun and cMunFG both take the full code.
        ws_linha = ws_linha & "cUF=" & Mid(Empresa.Ibge, 1, 2) & vbCrLf
        ws_linha = ws_linha & "fone =" & PdvModulo.EliminaPontoseBarras(Empresa.Fone) & vbCrLf

        ws_linha = ws_linha & "" & vbCrLf
        'Seção dados do cliente
        ws_linha = ws_linha & "[destinatario]" & vbCrLf
        ' For IdDest "3" the client's document, cleaned and cut to 14 characters, goes to
        ' idEstrangeiro and CNPJCPF stays blank. Otherwise a CPF typed at the sale (ws_cpf) takes
        ' precedence over the client's registered document.
        If IdDest = "3" Then
            ws_linha = ws_linha & "idEstrangeiro =" & Mid(EliminaPontoseBarras(Trim(Cliente.CgcCpf)), 1, 14) & vbCrLf
            ws_linha = ws_linha & "CNPJCPF=" & vbCrLf
        Else
            ws_linha = ws_linha & "idEstrangeiro =" & vbCrLf
            If ws_cpf.Trim <> "" Then
                ws_linha = ws_linha & "CNPJCPF=" & ws_cpf & vbCrLf
            Else
                ws_linha = ws_linha & "CNPJCPF=" & Mid(EliminaPontoseBarras(Trim(Cliente.CgcCpf)), 1, 14) & vbCrLf
            End If

        End If


        ' The recipient name goes through SubstituiAcentos and is cut to 60 characters.
        ws_linha = ws_linha & "xNome=" & Mid(SubstituiAcentos(Cliente.RazaoSocial), 1, 60) & vbCrLf

        ' A legal person ("J") registered as "ISENTO" (in any case) gets IndIEDest 2 and
        ' IE=ISENTO. One with any other non-blank registration gets 1 and the cleaned number. A
        ' blank registration, or any other person type, gets 9 with an empty IE.
        If Cliente.Pessoa = "J" Then
            If Cliente.Rg_inscr.Trim <> "" Then
                If Cliente.Rg_inscr.ToUpper.Trim = "ISENTO" Then
                    ws_linha = ws_linha & "IndIEDest=2" & vbCrLf
                    ws_linha = ws_linha & "IE =ISENTO" & vbCrLf
                Else
                    ws_linha = ws_linha & "IndIEDest=1" & vbCrLf
                    ws_linha = ws_linha & "IE =" & EliminaPontoseBarras(Cliente.Rg_inscr.Trim) & vbCrLf
                End If
            Else
                ws_linha = ws_linha & "IndIEDest=9" & vbCrLf
                ws_linha = ws_linha & "IE =" & vbCrLf
            End If
        Else
            ws_linha = ws_linha & "IndIEDest=9" & vbCrLf
            ws_linha = ws_linha & "IE =" & vbCrLf
        End If


        ws_linha = ws_linha & "ISUF=" & vbCrLf
        ' When PDV/EmailContabilidade holds an address, it is joined to the client's address with
        ' ";" (client first), or used alone if the client has none. Without it, only the client's
        ' address is written, possibly empty.
        If CaixaModulo.Fu_le_Meuini("PDV", "EmailContabilidade", 300).Trim <> "" Then
            If Trim(Cliente.Email) <> "" Then
                ws_linha = ws_linha & "Email=" & Trim(Cliente.Email) & ";" & CaixaModulo.Fu_le_Meuini("PDV", "EmailContabilidade", 300).Trim & vbCrLf
            Else
                ws_linha = ws_linha & "Email=" & CaixaModulo.Fu_le_Meuini("PDV", "EmailContabilidade", 300).Trim & vbCrLf
            End If
        Else
            ws_linha = ws_linha & "Email=" & Trim(Cliente.Email) & vbCrLf
        End If

        ' A space is appended before the 60-character cut, so streets shorter than 60 characters
        ' keep a trailing space.
        ws_linha = ws_linha & "xLgr=" & Mid(Trim(SubstituiAcentos(Endereço.Rua)) + " ", 1, 60) & vbCrLf

        ' A blank house number is written as "S/N".
        ws_linha = ws_linha & "nro=" & IIf(Trim(Endereço.Numero) = "", "S/N", Trim(Endereço.Numero)) & vbCrLf

        ws_linha = ws_linha & "xCpl =" & Mid(Trim(SubstituiAcentos(Endereço.Complemento) + " "), 1, 60) & vbCrLf

        ws_linha = ws_linha & "xBairro=" & Mid(Trim(SubstituiAcentos(Endereço.Bairro)), 1, 60) & vbCrLf
        ' Foreign addresses use a fixed placeholder municipality, state and CEP, and take cPais
        ' from CodMunicípio and xPais from Complemento.
        If IdDest = "3" Then
            ws_linha = ws_linha & "cMun =9999999" & vbCrLf

            ws_linha = ws_linha & "xMun=EXTERIOR" & vbCrLf
            ws_linha = ws_linha & "UF=EX" & vbCrLf
            ws_linha = ws_linha & "CEP =00000000" & vbCrLf
            ws_linha = ws_linha & "cPais = " + Endereço.CodMunicípio & vbCrLf
            ws_linha = ws_linha & "xPais = " + Endereço.Complemento & vbCrLf
        Else
            ' Domestic customers get the municipality code and the city name from the address.
            ws_linha = ws_linha & "cMun =" & Trim(Endereço.CodMunicípio) & vbCrLf
            ws_linha = ws_linha & "xMun=" & Mid(Trim(SubstituiAcentos(Endereço.Cidade)), 1, 60) & vbCrLf
            ws_linha = ws_linha & "UF=" & UCase(Trim(Endereço.Estado)) & vbCrLf
            ' The CEP keeps only what RetornaNúmero returns from the trimmed text.
            ws_linha = ws_linha & "CEP =" & PdvModulo.RetornaNúmero(Trim(Endereço.CEP)) & vbCrLf
            ws_linha = ws_linha & "cPais = 1058" & vbCrLf
            ws_linha = ws_linha & "xPais = BRASIL" & vbCrLf
        End If
        ws_linha = ws_linha & "fone =" & ws_TelCliente & vbCrLf
        ws_linha = ws_linha & "" & vbCrLf

        Dim ws_TotalBcIcms As Decimal
        Dim TotalIcmsSubst As Decimal
        Dim ws_valorproduto As Decimal
        Dim ws_TotalPis As Decimal
        Dim ws_TotalCofins As Decimal
        Dim Ws_ICMS_desonerado As Decimal
        Dim ws_lctoRpa As Decimal
        Dim ws_TotalIcmsST As Decimal
        Dim ws_seguroNota As Decimal
        Dim ws_descontoNota As Decimal
        Dim ws_contador As String
        Dim ws_tipoproduto As String
        Dim ws_lctoPis As Decimal
        Dim ws_lctoCofins As Decimal

        ws_TotalBcIcms = 0.0
        Dim contador As Integer = 0
        ws_lctoIcms = 0.0
        TotalIcmsSubst = 0.0
        ws_valorproduto = 0.0
        ws_TotalPis = 0.0
        ws_TotalCofins = 0.0
        Ws_ICMS_desonerado = 0.0
        ws_TotalBcIcms = 0.0
        ws_lctoPis = 0.0
        ws_lctoCofins = 0.0
        ws_lctoRpa = 0.0
        ws_lctoIcms = 0.0

        ' Blocks the calling thread for two seconds before the item loop; when called from the
        ' form, the window does not respond during that time.
        Threading.Thread.Sleep(2000)
        ' Shared discount state is reset so nothing from a previous sale remains in it.
        ws_DescontoTotal = 0.0
        ws_lctoDesconto.Clear()
        ws_descontoTroca = 0.0
        ' Items are indexed from 0, but section suffixes use ws_l + 1 in format "000", so the
        ' first item writes [Produto001], [ICMS001] and so on; a thousandth item would get a
        ' four-digit suffix.
        For ws_l As Integer = 0 To ListaItensNota.Count - 1

            '------------------------------------------------------------------------------------------ 

            contador = contador + 1
            ' When an item's code is "99999", the description and total of every item from index 1
            ' to the last are appended to Obs as " - desc R$ total, ". The walk always starts at
            ' index 1, and a second "99999" item appends the list again. Format "###,##0.00"
            ' groups digits, e.g. 1234.5 becomes "1,234.50" under a culture using those
            ' separators.
            If Trim(ListaItensNota.Item(ws_l).Código) = "99999" Then 'verifica se há taxa de servico       
                Dim ws_rh As Integer = 1
                While ws_rh <= ListaItensNota.Count - 1
                    PdvModulo.Obs = PdvModulo.Obs & " - " & Trim(ListaItensNota.Item(ws_rh).Descrição) & " R$ " & Format(ListaItensNota.Item(ws_rh).Total, "###,##0.00") & ", "
                    ws_rh = ws_rh + 1
                End While

            End If

            ' Per-item freight share, discount and expense share: the freight share feeds the RPA
            ' credit and is written as vFrete, and the expense share is written as vOutro.
            ws_frete = ListaItensNota.Item(ws_l).rateioFrete
            ws_descontoNota = ListaItensNota.Item(ws_l).desconto
            ws_seguroNota = ListaItensNota.Item(ws_l).RateioDespesas

            ' Only items with a positive quantity add to ws_total and ws_TotalNota. Each product
            ' is rounded through Format to two decimals before it is added, e.g. 3 x 1.333 = 3.999
            ' adds 4.00.
            If ListaItensNota.Item(ws_l).Qtde > 0 Then

                ' A database null in the ST value is replaced by 0 so that the sums and Format
                ' calls below receive a number.
                If IsDBNull(ListaItensNota.Item(ws_l).ValorIcmsSubst) Then
                    ListaItensNota.Item(ws_l).ValorIcmsSubst = 0
                End If

                ws_total = ws_total + Format(ListaItensNota.Item(ws_l).Qtde * ListaItensNota.Item(ws_l).Unitário, "###,##0.00") + Format(ListaItensNota.Item(ws_l).ValorIcmsSubst, "###,##0.00")
                ws_TotalNota = ws_TotalNota + Format((ListaItensNota.Item(ws_l).Qtde * ListaItensNota.Item(ws_l).Unitário) + ListaItensNota.Item(ws_l).ValIpi + ListaItensNota.Item(ws_l).ValorIcmsSubst, "###,##0.00")

            End If

            ' A product missing from the catalogue cancels the whole export; ws_linha keeps the
            ' partial text, but no file is written.
            Produto = Oprodutos.ConsultarProdutoPorCódigo(ListaItensNota.Item(ws_l).Código)
            If Produto Is Nothing Then
                MsgBox("Produto Não Encontrado: " & ListaItensNota.Item(ws_l).Código & " " & Err.Description & ", Operação Cancelada.")
                Exit Function
            End If

            ' A product without an NCM also cancels the export; one whose NCM has the wrong length
            ' is allowed and gets the default NCM further down.
            If Trim(Produto.NCM) = "" Then
                MsgBox("Produto Não Possui NCM Cadastrado: " & ListaItensNota.Item(ws_l).Código & " , Operação Cancelada.")
                Exit Function
            End If

            ws_contador = 0
            ws_finnfe = 1


            ' CST/CSOSN and CFOP come from each item, and the item's CFOP replaces the
            ' invoice-level one computed before the loop.
            ws_cst = ListaItensNota.Item(ws_l).Sittributária
            ws_cfop = ListaItensNota.Item(ws_l).cfop
            ws_tipoproduto = "1"

            Dim ws_cstdoPIS As String
            Dim ws_cstDacofins As String
            ' Both flags follow Produtos/pis, the same key that gates the PIS and COFINS sections
            ' below.
            If Trim(CaixaModulo.Fu_le_Meuini("Produtos", "pis", 10)) <> "" Then
                ws_cstdoPIS = "S"
                ws_cstDacofins = "S"
            Else
                ws_cstdoPIS = "N"
                ws_cstDacofins = "N"
            End If

            If UCase(CaixaModulo.Fu_le_Meuini("Produtos", "Servico", 3)) = "S" Then
                ws_cfop = ListaItensNota.Item(ws_l).cfop
            End If

            'barras
            If UCase(CaixaModulo.Fu_le_Meuini("NotaFiscal", "ImprimirReferencia", 3)) = "S" Then
                ' cProd is the product reference when ImprimirReferencia is "S" and the reference
                ' is filled; otherwise it is the stock code.
                If Trim(Produto.estoque_referência) <> "" Then
                    Cod_Prod = Trim(Produto.estoque_referência)
                Else
                    Cod_Prod = Trim(Produto.estoque_codigo)
                End If
            Else
                Cod_Prod = Trim(Produto.estoque_codigo)
            End If

            ' With ImprimirBarras "N", every item is "SEM GTIN". Otherwise a barcode is kept only
            ' when it is numeric, at least 12 characters long and accepted by Ean13, and any other
            ' code becomes "SEM GTIN". A blank setting takes this second path.
            If UCase(CaixaModulo.Fu_le_Meuini("NotaFiscal", "ImprimirBarras", 3)) = "N" Then
                ws_cbarra = "SEM GTIN"
                Select Case Mid(Produto.estoque_CodBarras, 1, 3)
                    Case "788"
                        ws_cbarra = "SEM GTIN"
                    Case "200"
                        ws_cbarra = "SEM GTIN"
                End Select
            Else
                ws_cbarra = Trim(Produto.estoque_CodBarras) + " "
                ' Len is taken on the untrimmed code, while Ean13 receives the trimmed one.
                If IsNumeric(Produto.estoque_CodBarras) = True Then
                    If Len(Produto.estoque_CodBarras) >= 12 Then
                        If Ean13(Produto.estoque_CodBarras.Trim) Then
                            ws_cbarra = Trim(Produto.estoque_CodBarras)
                        Else
                            ws_cbarra = "SEM GTIN"
                        End If

                    Else
                        ws_cbarra = "SEM GTIN"
                    End If
                Else
                    ws_cbarra = "SEM GTIN"
                End If

                ' The prefix check runs after validation, so a code beginning with 788 or 200 is
                ' replaced even when Ean13 accepts it.
                Select Case Mid(Produto.estoque_CodBarras, 1, 3)
                    Case "788"
                        ws_cbarra = "SEM GTIN"
                    Case "200"
                        ws_cbarra = "SEM GTIN"
                End Select
            End If
            ' ImprimirBarrasNoProduto "S" with a filled barcode makes the untrimmed barcode the
            ' cProd, overriding the reference or stock code chosen above.
            If UCase(CaixaModulo.Fu_le_Meuini("NotaFiscal", "ImprimirBarrasNoProduto", 3)) = "S" And Produto.estoque_CodBarras.Trim <> "" Then
                Cod_Prod = Produto.estoque_CodBarras
            End If

            ' This blanks the product record and the item's CEST in memory; the CEST line below
            ' takes the item's own CEST.
            If UCase(Trim(CaixaModulo.Fu_le_Meuini("NotaFiscal", "cest", 3))) = "N" Then Produto.Cest = "" : ListaItensNota.Item(ws_l).CEST = ""

            ' Opens the product section; cEAN and cEANTrib both carry the barcode value chosen
            ' above.
            ws_linha = ws_linha & "[Produto" & Format(ws_l + 1, "000") & "]" & vbCrLf
            ws_linha = ws_linha & "cProd=" & Cod_Prod & vbCrLf
            ws_linha = ws_linha & "infAdProd =" & vbCrLf
            ws_linha = ws_linha & "cEAN=" & ws_cbarra & vbCrLf
            ws_linha = ws_linha & "cEANTrib=" & ws_cbarra & vbCrLf

            ' xProd comes from the item's description, not the product record, after
            ' SubstituiAcentos and trimming.
            ws_linha = ws_linha & "xProd=" & Trim(SubstituiAcentos(ListaItensNota.Item(ws_l).Descrição)) & descriçao & vbCrLf
            ' An NCM that is not exactly 8 characters after trimming is replaced by PDV/NcmPadrao;
            ' an 8-character one is written as stored.
            If Produto.NCM.Trim().Length <> 8 Then
                ws_linha = ws_linha & "NCM =" & CaixaModulo.Fu_le_Meuini("PDV", "NcmPadrao", 10).Trim & vbCrLf
            Else
                ws_linha = ws_linha & "NCM =" & Produto.NCM & vbCrLf
            End If

            ws_linha = ws_linha & "CEST =" & ListaItensNota.Item(ws_l).CEST & vbCrLf
            ws_linha = ws_linha & "EXTIPI=" & vbCrLf
            ws_linha = ws_linha & "CFOP=" & ws_cfop & vbCrLf
            ' A blank unit becomes "UN", and longer units are cut to 6 characters; the same rule
            ' fills uTrib for domestic sales.
            If Produto.estoque_unidade.Trim = "" Then
                ws_linha = ws_linha & "uCom =UN" & vbCrLf
            Else
                ws_linha = ws_linha & "uCom =" & Mid(Produto.estoque_unidade, 1, 6) & vbCrLf
            End If

            ' Quantities use four decimals and go through TrocaPontoVirgula; unit price and item
            ' total use the Decimais format field.
            ws_linha = ws_linha & "qCom=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).Qtde, "0.0000")) & vbCrLf
            ws_linha = ws_linha & "vUnCom=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).Unitário, Decimais)) & vbCrLf

            ws_linha = ws_linha & "vProd=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).Total, Decimais)) & vbCrLf
            If IdDest = "3" Then
                ws_linha = ws_linha & "uTrib =KG" & vbCrLf
            Else
                If Produto.estoque_unidade.Trim = "" Then
                    ws_linha = ws_linha & "uTrib =UN" & vbCrLf
                Else
                    ws_linha = ws_linha & "uTrib =" & Mid(Produto.estoque_unidade, 1, 6) & vbCrLf
                End If
            End If
            ws_linha = ws_linha & "indRegra = A" & vbCrLf
            ws_linha = ws_linha & "qTrib=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).Qtde, "0.0000")) & vbCrLf
            ws_linha = ws_linha & "vUnTrib=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).Unitário, Decimais)) & vbCrLf
            ws_linha = ws_linha & "vDesc=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).desconto, Decimais)) & vbCrLf
            ' vFrete and vOutro append the raw Decimal, so their text follows the current culture
            ' instead of passing through TrocaPontoVirgula.
            ws_linha = ws_linha & "vFrete=" & ws_frete & vbCrLf
            ws_linha = ws_linha & "vSeguro=" & 0 & vbCrLf
            ws_linha = ws_linha & "vSeg=" & 0 & vbCrLf
            ws_linha = ws_linha & "vOutro=" & ws_seguroNota & vbCrLf
            ws_linha = ws_linha & "indTot=1" & vbCrLf
            ws_linha = ws_linha & "xPed=" & ListaItensNota.Item(ws_l).PedidoCompra & vbCrLf
            ws_linha = ws_linha & "nitemPed=" & ListaItensNota.Item(ws_l).ItemCompra & vbCrLf
            ws_linha = ws_linha & "nFCI=" & vbCrLf
            ws_linha = ws_linha & "nRECOPI=" & vbCrLf
            ' The returned-IPI percentage and value are written with four decimals.
            ws_linha = ws_linha & "pDevol=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).pIPIDevolvido, "0.0000")) & vbCrLf
            ws_linha = ws_linha & "vIPIDevol=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).vIPIDevolvido, "0.0000")) & vbCrLf
            ' When enabled, these add further infAdProd lines after the empty one at the top of
            ' the section: first the product's second description, then its memo.
            If CaixaModulo.Fu_le_Meuini("NotaFiscal", "ImprimirComplementoProduto", 3).ToUpper = "S" Then
                ws_linha = ws_linha & "infAdProd=" & Trim(SubstituiAcentos(Produto.estoque_descrição2.Trim)) & vbCrLf
            End If
            If CaixaModulo.Fu_le_Meuini("NotaFiscal", "ImprimirObsProduto", 3).ToUpper = "S" Then
                ws_linha = ws_linha & "infAdProd=" & Trim(SubstituiAcentos(Produto.estoque_memo.Trim)) & vbCrLf
            End If
            ' cBenef is written only when the product has one and the two characters after the
            ' origin digit of the item's situation code are "41".
            If Produto.CBenef.Trim <> "" And Mid(ListaItensNota.Item(ws_l).Sittributária, 2, 2) = "41" Then
                ws_linha = ws_linha & "cBenef=" & Produto.CBenef & vbCrLf
            End If

            ' Adds the item's gross value plus its rounded ST value. For 201 and 203 items the ST
            ' value is added once more in the Select below, e.g. 2 x 10 with ST 1.50 adds 21.50
            ' here and 1.50 there.
            TotalIcmsSubst = TotalIcmsSubst + (ListaItensNota.Item(ws_l).Qtde * ListaItensNota.Item(ws_l).Unitário) + Format(ListaItensNota.Item(ws_l).ValorIcmsSubst, "###,##0.00")


            If Trim(ws_tipoproduto) = "0" Then
                ws_valorproduto = ws_valorproduto + (ListaItensNota.Item(ws_l).Qtde * ListaItensNota.Item(ws_l).Unitário)
            End If
            ' The item's approximate tax (Imposto), with two decimals.
            ws_linha = ws_linha & "vTotTrib=" & TrocaPontoVirgula(Trim(Format(ListaItensNota.Item(ws_l).Imposto, "0.00"))) & vbCrLf

            ws_linha = ws_linha & "" & vbCrLf

            ' FormatNumber rounds the setting to two places before CDec, so "2.5" becomes 2.50; a
            ' blank setting keeps the value from an earlier item, or 0.
            If Trim(CaixaModulo.Fu_le_Meuini("NotaFiscal", "RPA", 5)) <> "" Then
                ws_percrpa = CDec(FormatNumber(CaixaModulo.Fu_le_Meuini("NotaFiscal", "RPA", 5), 2))
            End If

            ' The situation code's first character is the origin, and the next three are matched
            ' here, e.g. "0101" gives origin 0 and case "101". Cases 102, 500 and 900 add nothing
            ' to the running totals.
            Select Case Mid(ListaItensNota.Item(ws_l).Sittributária, 2, 3)
                Case "101"
                    ' Unless PermitirICMS is "S", a 101 item earns credit = (item total + freight
                    ' share) x RPA% / 100, rounded to two places; e.g. (200 + 10) x 2.5 / 100 =
                    ' 5.25. The credit is added to ws_lctoIcms and the base to Ws_ICMS_desonerado.
                    ' With RPA blank a message is shown, the export goes on, and ws_lctoRpa keeps
                    ' its previous value, which is still written as vCredICMSSN.
                    If CaixaModulo.Fu_le_Meuini("NotaFiscal", "PermitirICMS", 3).Trim.ToUpper <> "S" Then
                        If Trim(CaixaModulo.Fu_le_Meuini("NotaFiscal", "RPA", 5)) <> "" Then
                            ws_lctoRpa = CDec(FormatNumber((((ListaItensNota.Item(ws_l).Total + ws_frete) * ws_percrpa) / 100), 2))
                            ws_lctoIcms = ws_lctoIcms + ws_lctoRpa
                            Ws_ICMS_desonerado = Ws_ICMS_desonerado + ListaItensNota.Item(ws_l).Total + ws_frete
                        Else
                            MsgBox("Percentual de Aproveitamento de ICMS Inválido, Verificar RPA.", MsgBoxStyle.Critical)
                        End If
                    End If

                    '---------------------------
                Case "102"
                    '---------------------------
                Case "201"
                    ' Case 201 uses the same credit formula without checking RPA, so a blank
                    ' setting gives a credit of 0. It also adds the ST value to TotalIcmsSubst,
                    ' rounded to two places.
                    If CaixaModulo.Fu_le_Meuini("NotaFiscal", "PermitirICMS", 3).Trim.ToUpper <> "S" Then
                        ws_lctoRpa = CDec(FormatNumber((((ListaItensNota.Item(ws_l).Total + ws_frete) * ws_percrpa) / 100), 2))
                        ws_lctoIcms = ws_lctoIcms + ws_lctoRpa
                        Ws_ICMS_desonerado = Ws_ICMS_desonerado + ListaItensNota.Item(ws_l).Total + ws_frete
                        TotalIcmsSubst = CDec(FormatNumber(TotalIcmsSubst + ListaItensNota.Item(ws_l).ValorIcmsSubst, 2))
                    End If
                    '---------------------------
                Case "202"
                    ' For 202 and 203 the ST base is summed into ws_TotalBcIcms, which later
                    ' drives the own-operation ICMS note in Obs.
                    ws_TotalBcIcms = ws_TotalBcIcms + (ListaItensNota.Item(ws_l).BaseIcmsSubst)

                Case "203"
                    ws_TotalBcIcms = ws_TotalBcIcms + (ListaItensNota.Item(ws_l).BaseIcmsSubst)
                    TotalIcmsSubst = CDec(FormatNumber(TotalIcmsSubst + ListaItensNota.Item(ws_l).ValorIcmsSubst, 2))
                Case "500"

                Case "900"
                    '--------------
            End Select
            '-------------------

            ws_linha = ws_linha & vbCrLf
            ws_linha = ws_linha & "[ICMS" & Format(ws_l + 1, "000") & "]" & vbCrLf
            ' orig is the first character of the item's situation code.
            ws_linha = ws_linha & "orig =" & Mid(ws_cst, 1, 1) & vbCrLf


            ' Regimes "3" and "2" write a two-character CST ("41" for IdDest "3"); any other
            ' regime writes a three-character CSOSN ("300" for IdDest "3"). For "0101" that is CST
            ' "10" or CSOSN "101".
            If Empresa.Regime = "3" Then
                If IdDest = "3" Then
                    ws_linha = ws_linha & "CST=41" & vbCrLf
                Else
                    ws_linha = ws_linha & "CST=" & Mid(ListaItensNota.Item(ws_l).Sittributária, 2, 2) & vbCrLf
                End If
            ElseIf Empresa.Regime = "2" Then
                If IdDest = "3" Then
                    ws_linha = ws_linha & "CST=41" & vbCrLf
                Else
                    ws_linha = ws_linha & "CST=" & Mid(ListaItensNota.Item(ws_l).Sittributária, 2, 2) & vbCrLf
                End If
            Else
                If IdDest = "3" Then
                    ws_linha = ws_linha & "CSOSN =300" & vbCrLf
                Else
                    ws_linha = ws_linha & "CSOSN =" & Mid(ListaItensNota.Item(ws_l).Sittributária, 2, 3) & vbCrLf
                End If
            End If

            ' modBC is fixed at 5, and pRedBC is the item's base-reduction percentage.
            ws_linha = ws_linha & "modBC=5" & vbCrLf
            ws_linha = ws_linha & "pRedBC=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).PercRedBaseIcms, "0.00")) & vbCrLf

            ' A reduced base for a client whose registration is not "ISENTO" loads the
            ' reduced-ICMS message into ws_ObsIcmsRed, which goes into infCpl; nothing in this
            ' method clears it.
            If ListaItensNota.Item(ws_l).PercRedBaseIcms > 0 Then
                If Cliente.Rg_inscr.ToUpper.Trim <> "ISENTO" Then
                    ws_ObsIcmsRed = Trim(CaixaModulo.Fu_le_Meuini("NotaFiscal", "MensagIcmsReduzido", 200))
                End If
            End If

            ' With a positive base, the item's ICMS base, rate and value are written; otherwise
            ' all three are zero. pICMS uses FormatNumber without TrocaPontoVirgula, unlike vBC
            ' and vICMS.
            If ListaItensNota.Item(ws_l).BaseIcms > 0 Then
                ws_linha = ws_linha & "vBC=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).BaseIcms, "0.00")) & vbCrLf
                ws_linha = ws_linha & "pICMS=" & FormatNumber(ListaItensNota.Item(ws_l).PercIcms, 2) & vbCrLf
                ws_linha = ws_linha & "vICMS=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).ValIcms, "0.00")) & vbCrLf
            Else
                ws_linha = ws_linha & "vBC=" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
                ws_linha = ws_linha & "pICMS=" & FormatNumber(0, 2) & vbCrLf
                ws_linha = ws_linha & "vICMS=" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
            End If


            ' modBCST is 4 and pICMSST is the state's internal rate only when the item has a
            ' positive ST value; otherwise modBCST is blank and pICMSST is "0.00".
            If ListaItensNota.Item(ws_l).ValorIcmsSubst > 0 Then
                ws_linha = ws_linha & "modBCST=4" & vbCrLf
            Else
                ws_linha = ws_linha & "modBCST=" & vbCrLf
            End If

            ws_linha = ws_linha & "pMVAST=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).MargemIcmsSubst, "0.00")) & vbCrLf
            ws_linha = ws_linha & "pRedBCST=" & vbCrLf
            ws_linha = ws_linha & "vBCST=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).BaseIcmsSubst, "0.00")) & vbCrLf
            If ListaItensNota.Item(ws_l).ValorIcmsSubst > 0 Then
                ws_linha = ws_linha & "pICMSST=" & TrocaPontoVirgula(Format(Estado.AliqInterna, "0.00")) & vbCrLf
            Else
                ws_linha = ws_linha & "pICMSST=0.00" & vbCrLf
            End If


            ws_linha = ws_linha & "vICMSST=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).ValorIcmsSubst, "0.00")) & vbCrLf
            ws_linha = ws_linha & "UFST=" & vbCrLf
            ws_linha = ws_linha & "pBCOp=" & vbCrLf
            ws_linha = ws_linha & "pST=" & vbCrLf
            ws_linha = ws_linha & "vICMSSubstituto=" & vbCrLf
            ws_linha = ws_linha & "motDesICMS=" & vbCrLf
            ' Retained-ST and FCP-ST fields come straight from the item, with two decimals.
            ws_linha = ws_linha & "vBCSTRet=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).vBCFCPSTRet, "0.00")) & vbCrLf
            ws_linha = ws_linha & "vBCFCPST=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).vBCFCPST, "0.00")) & vbCrLf
            ws_linha = ws_linha & "pFCPST=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).pFCPST, "0.00")) & vbCrLf
            ws_linha = ws_linha & "vFCPST=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).vFCPST, "0.00")) & vbCrLf
            ws_linha = ws_linha & "vBCFCPSTRet=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).vBCFCPSTRet, "0.00")) & vbCrLf
            ws_linha = ws_linha & "vFCPSTRet=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).vFCPSTRet, "0.00")) & vbCrLf

            ' Regime "3" leaves the Simples credit fields blank. For other regimes a 101 item
            ' writes ws_percrpa and ws_lctoRpa unformatted, and other codes leave the fields
            ' blank.
            If Empresa.Regime = "3" Then
                ws_linha = ws_linha & "pCredSN=" & vbCrLf
                ws_linha = ws_linha & "vCredICMSSN=" & vbCrLf
            Else

                'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX

                If Mid(ListaItensNota.Item(ws_l).Sittributária, 2, 3) = "101" Then
                    ws_linha = ws_linha & "pCredSN=" & ws_percrpa & vbCrLf
                    ws_linha = ws_linha & "vCredICMSSN=" & ws_lctoRpa & vbCrLf
                Else
                    ws_linha = ws_linha & "pCredSN=" & vbCrLf
                    ws_linha = ws_linha & "vCredICMSSN=" & vbCrLf
                End If

            End If
            ws_linha = ws_linha & "vBCSTDest=" & vbCrLf

            ws_linha = ws_linha & "vICMSSTDest=" & vbCrLf
            ws_linha = ws_linha & "vICMSDeson=" & vbCrLf
            ws_linha = ws_linha & "vICMSOp=" & vbCrLf
            ws_linha = ws_linha & "" & vbCrLf


            ' For an RJ company selling within its own state, pFCP comes from the state record and
            ' vFCP from the item; Endereço.Estado is compared untrimmed against the trimmed
            ' company state.
            If Empresa.Estado.Trim.ToUpper = "RJ" Then
                If Endereço.Estado = Empresa.Estado.Trim Then
                    ws_linha = ws_linha & "pFCP=" & FormatNumber(Estado.FCP, 2) & vbCrLf
                    ws_linha = ws_linha & "vFCP=" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).vFCPUFDest, "0.00")) & vbCrLf

                End If
            End If
            ws_linha = ws_linha & "" & vbCrLf

            '----------------------------------------------------------------IPI

            If CaixaModulo.Fu_le_Meuini("NotaFiscal", "ImprimirIPI", 3).Trim.ToUpper <> "N" Then

                ' The IPI section is written unless ImprimirIPI is "N", so a blank setting still
                ' writes it; cEnq is fixed at 999.
                ws_linha = ws_linha & "[IPI" & Format(ws_l + 1, "000") & "]" & vbCrLf
                ws_linha = ws_linha & "CST = " & ListaItensNota.Item(ws_l).SitTribIpi & vbCrLf

                ws_linha = ws_linha & "clEnq =" & vbCrLf
                ws_linha = ws_linha & "CNPJProd =" & vbCrLf
                ws_linha = ws_linha & "cSelo =" & vbCrLf
                ws_linha = ws_linha & "qSelo =" & vbCrLf

                ws_linha = ws_linha & "cEnq =999" & vbCrLf
                ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).BaseIpi, "0.00")) & vbCrLf
                ws_linha = ws_linha & "qUnid =" & vbCrLf
                ws_linha = ws_linha & "vUnid =" & vbCrLf
                ws_linha = ws_linha & "pIPI =" & FormatNumber(ListaItensNota.Item(ws_l).PerIpi, 2) & vbCrLf
                ws_linha = ws_linha & "vIPI = " & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).ValIpi, "0.00")) & vbCrLf

                ws_linha = ws_linha & "" & vbCrLf
            End If

            '-----------------------------------------------------------------PIS

            If Trim(CaixaModulo.Fu_le_Meuini("Produtos", "pis", 10)) <> "" Then

                ' PIS and COFINS sections exist only when Produtos/pis is filled, but the rates
                ' used are NotaFiscal/pis and NotaFiscal/cofins. A blank rate shows a message and
                ' writes no section for that item, only an empty line.
                If ws_cstdoPIS = "S" Then
                    ws_ImpProdPis = Trim(CaixaModulo.Fu_le_Meuini("NotaFiscal", "pis", 10))

                    If ws_ImpProdPis.Trim = "" Then
                        MsgBox("Verificar aliquota de PIS/Cofins.", MsgBoxStyle.Critical)
                        ws_ImpProdPis = 0
                    Else

                        ws_lctoPis = FormatNumber((ListaItensNota.Item(ws_l).Total) * ws_ImpProdPis / 100, 2)

                        ' vPIS and the PIS total use the stored ValPis, not a value recomputed
                        ' from the rate.
                        ws_TotalPis = ws_TotalPis + ListaItensNota.Item(ws_l).ValPis
                        ws_linha = ws_linha & "[PIS" & Format(ws_l + 1, "000") & "]" & vbCrLf
                        ws_linha = ws_linha & "CST =" & ListaItensNota.Item(ws_l).CSTPis & vbCrLf
                        If ListaItensNota.Item(ws_l).ValPis > 0 Then


                            ' vBC is item total minus discount, and also minus the item's ICMS
                            ' when RetirarIcmsPisCofins is "S"; e.g. 100 - 10 - 18 gives 72
                            ' instead of 90.
                            If CaixaModulo.Fu_le_Meuini("PDV", "RetirarIcmsPisCofins", 3).Trim.ToUpper = "S" Then
                                ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(((ListaItensNota.Item(ws_l).Total - ListaItensNota.Item(ws_l).desconto) - ListaItensNota.Item(ws_l).ValIcms), "0.00")) & vbCrLf
                            Else
                                ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(((ListaItensNota.Item(ws_l).Total - ListaItensNota.Item(ws_l).desconto)), "0.00")) & vbCrLf
                            End If
                            ' pPIS is the setting's text as read, with no formatting.
                            ws_linha = ws_linha & "pPIS =" & ws_ImpProdPis & vbCrLf
                            ws_linha = ws_linha & "qBCProd =" & vbCrLf
                            ws_linha = ws_linha & "vAliqProd =" & vbCrLf
                            ws_linha = ws_linha & "vPIS =" & TrocaPontoVirgula(Format(ListaItensNota.Item(ws_l).ValPis, "0.00")) & vbCrLf

                        Else
                            ' An item with no PIS value writes a zero base, rate and value but
                            ' keeps its CST.
                            ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format((0), "0.00")) & vbCrLf
                            ws_linha = ws_linha & "pPIS =" & FormatNumber(0, 2) & vbCrLf
                            ws_linha = ws_linha & "qBCProd =" & vbCrLf
                            ws_linha = ws_linha & "vAliqProd =" & vbCrLf
                            ws_linha = ws_linha & "vPIS =" & TrocaPontoVirgula(Format((0), "0.00")) & vbCrLf

                        End If

                    End If
                    ws_linha = ws_linha & "" & vbCrLf
                Else
                    ws_ImpProdPis = 0
                    ws_TotalPis = 0
                End If

                '------------------------------------------------------------------------------------------COFINS

                If ws_cstDacofins = "S" Then
                    ws_ImpProdCofins = Trim(CaixaModulo.Fu_le_Meuini("NotaFiscal", "cofins", 10))

                    If ws_ImpProdCofins.Trim = "" Then
                        MsgBox("Verificar aliquota de PIS/Cofins.", MsgBoxStyle.Critical)
                        ws_ImpProdCofins = 0

                    Else

                        ' COFINS follows the same rules as PIS, except that pCOFINS and vCOFINS go
                        ' through FormatNumber instead of TrocaPontoVirgula.
                        ws_lctoCofins = FormatNumber((ListaItensNota.Item(ws_l).Total) * ws_ImpProdCofins / 100, 2)

                        ws_TotalCofins = ws_TotalCofins + ListaItensNota.Item(ws_l).ValCofins
                        ws_linha = ws_linha & "[COFINS" & Format(ws_l + 1, "000") & "]" & vbCrLf
                        ws_linha = ws_linha & "CST =" & ListaItensNota.Item(ws_l).CSTCofins & vbCrLf

                        If ListaItensNota.Item(ws_l).ValCofins > 0 Then

                            If CaixaModulo.Fu_le_Meuini("PDV", "RetirarIcmsPisCofins", 3).Trim.ToUpper = "S" Then
                                ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(((ListaItensNota.Item(ws_l).Total - ListaItensNota.Item(ws_l).desconto) - ListaItensNota.Item(ws_l).ValIcms), "0.00")) & vbCrLf
                            Else
                                ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(((ListaItensNota.Item(ws_l).Total - ListaItensNota.Item(ws_l).desconto)), "0.00")) & vbCrLf
                            End If

                            ws_linha = ws_linha & "pCOFINS =" & FormatNumber(ws_ImpProdCofins, 2) & vbCrLf
                            ws_linha = ws_linha & "qBCProd =" & vbCrLf
                            ws_linha = ws_linha & "vAliqProd =" & vbCrLf
                            ws_linha = ws_linha & "vCOFINS =" & FormatNumber(ListaItensNota.Item(ws_l).ValCofins, 2) & vbCrLf

                        Else
                            ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format((0), "0.00")) & vbCrLf
                            ws_linha = ws_linha & "pCOFINS =" & FormatNumber((0), 2) & vbCrLf
                            ws_linha = ws_linha & "qBCProd =" & vbCrLf
                            ws_linha = ws_linha & "vAliqProd =" & vbCrLf
                            ws_linha = ws_linha & "vCOFINS =" & FormatNumber((0), 2) & vbCrLf

                        End If

                    End If
                    ws_linha = ws_linha & "" & vbCrLf
                Else
                    ws_ImpProdCofins = 0
                    ws_TotalCofins = 0
                End If
            End If

            'XXXXXXXXXXXXXXXXXXX-> INICIO DO MODULO REFORMA TRIBUTÁRIA
            If CaixaModulo.Fu_le_Meuini("PDV", "ReformaTributaria", 3).Trim.ToUpper = "S" Then
                ' With ReformaTributaria "S", each item gets IBS/CBS sections built from its
                ' stored CST, classification, base, rates and values. The deferral, returned-tax,
                ' rate-reduction and effective-rate fields are fixed at 0.
                ws_linha = ws_linha & "[IBSCBS" & Format(ws_l + 1, "000") & "]" & vbCrLf
                ws_linha = ws_linha & "CST=" & ListaItensNota.Item(ws_l).IBSCBS_CST & vbCrLf
                ws_linha = ws_linha & "cClassTrib =" & ListaItensNota.Item(ws_l).IBSCBS_cClassTrib & vbCrLf
                ws_linha = ws_linha & "" & vbCrLf
                ws_linha = ws_linha & "[gIBSCBS" & Format(ws_l + 1, "000") & "]" & vbCrLf
                ' vIBS takes the item's state-level IBS value (IBSUF_vIBSUF).
                ws_linha = ws_linha & "vBC=" & FormatNumber(ListaItensNota.Item(ws_l).IBSCBS_vBC, 2) & vbCrLf
                ws_linha = ws_linha & "vIBS=" & FormatNumber(ListaItensNota.Item(ws_l).IBSUF_vIBSUF, 2) & vbCrLf
                ws_linha = ws_linha & "" & vbCrLf

                ws_linha = ws_linha & "[gIBSUF" & Format(ws_l + 1, "000") & "]" & vbCrLf
                ws_linha = ws_linha & "pIBSUF=" & FormatNumber(ListaItensNota.Item(ws_l).IBSUF_pIBSUF, 2) & vbCrLf
                ws_linha = ws_linha & "vIBSUF=" & FormatNumber(ListaItensNota.Item(ws_l).IBSUF_vIBSUF, 2) & vbCrLf
                ws_linha = ws_linha & "pDif=0" & vbCrLf
                ws_linha = ws_linha & "vDif=0" & vbCrLf
                ws_linha = ws_linha & "vDevTrib=0" & vbCrLf
                ws_linha = ws_linha & "pRedAliq=0" & vbCrLf
                ws_linha = ws_linha & "pAliqEfet=0" & vbCrLf
                ws_linha = ws_linha & "" & vbCrLf

                ws_linha = ws_linha & "[gIBSMun" & Format(ws_l + 1, "000") & "]" & vbCrLf
                ws_linha = ws_linha & "pIBSMun=" & FormatNumber(ListaItensNota.Item(ws_l).IBSMun_pIBSMun, 2) & vbCrLf
                ws_linha = ws_linha & "vIBSMun=" & FormatNumber(ListaItensNota.Item(ws_l).IBSMun_vIBSMun, 2) & vbCrLf
                ws_linha = ws_linha & "pDif=0" & vbCrLf
                ws_linha = ws_linha & "vDif=0" & vbCrLf
                ws_linha = ws_linha & "vDevTrib=0" & vbCrLf
                ws_linha = ws_linha & "pRedAliq=0" & vbCrLf
                ws_linha = ws_linha & "pAliqEfet=0" & vbCrLf
                ws_linha = ws_linha & "" & vbCrLf

                ws_linha = ws_linha & "[gCBS" & Format(ws_l + 1, "000") & "]" & vbCrLf
                ws_linha = ws_linha & "pCBS=" & FormatNumber(ListaItensNota.Item(ws_l).CBS_pCBS, 2) & vbCrLf
                ws_linha = ws_linha & "vCBS=" & FormatNumber(ListaItensNota.Item(ws_l).CBS_vCBS, 2) & vbCrLf
                ws_linha = ws_linha & "pDif=0" & vbCrLf
                ws_linha = ws_linha & "vDif=0" & vbCrLf
                ws_linha = ws_linha & "vDevTrib=0" & vbCrLf
                ws_linha = ws_linha & "pRedAliq=0" & vbCrLf
                ws_linha = ws_linha & "pAliqEfet=0" & vbCrLf
                ws_linha = ws_linha & "" & vbCrLf
            End If
            'XXXXXXXXXXXXXXXXXXX-> FIM DO MODULO REFORMA TRIBUTÁRIA

        Next

        ' A zero TotalNota on the invoice object is replaced by TotalProdutos before vNF and
        ' ValorNota are written; the change stays only in memory.
        If Fatura.TotalNota = 0 Then Fatura.TotalNota = Fatura.TotalProdutos
        ws_linha = ws_linha & "[total]" & vbCrLf

        ' The invoice's ICMS base and value are written only when ValorIcms is positive; otherwise
        ' both are zero.
        If Fatura.ValorIcms > 0 Then
            ws_linha = ws_linha & "vBC=" & TrocaPontoVirgula(Format(Fatura.BaseIcms, "0.00")) & vbCrLf
            ws_linha = ws_linha & "vICMS =" & TrocaPontoVirgula(Format(Fatura.ValorIcms, "0.00")) & vbCrLf
        Else
            ws_linha = ws_linha & "vBC=" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
            ws_linha = ws_linha & "vICMS =" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
        End If


        ws_linha = ws_linha & "vICMSDeson=" & Format(0, "0.00") & vbCrLf

        ws_linha = ws_linha & "vBCST=" & TrocaPontoVirgula(Format(Fatura.BaseSubst, "0.00")) & vbCrLf
        ws_linha = ws_linha & "vST=" & TrocaPontoVirgula(Format(Fatura.IcmSubst, "0.00")) & vbCrLf


        ' vProd is TotalProdutos plus ws_TotalIcmsST minus ws_valorproduto; both adjustments stay
        ' 0 in this method, so the value equals TotalProdutos.
        ws_linha = ws_linha & "vProd=" & TrocaPontoVirgula(Format((Fatura.TotalProdutos + ws_TotalIcmsST) - ws_valorproduto, "0.00")) & vbCrLf
        ws_linha = ws_linha & "vFrete=" & TrocaPontoVirgula(Format(Fatura.Frete, "0.00")) & vbCrLf
        ws_linha = ws_linha & "vSeg=" & Format(0, "0.00") & vbCrLf
        ws_linha = ws_linha & "vDesc=" & TrocaPontoVirgula(Format(Fatura.Desconto, "0.00")) & vbCrLf
        ws_linha = ws_linha & "vII=0" & vbCrLf
        ws_linha = ws_linha & "vIPI=" & TrocaPontoVirgula(Format(Fatura.ValorIpi, "0.00")) & vbCrLf
        ws_linha = ws_linha & "vIPIDevol=" & TrocaPontoVirgula(Format(Fatura.vIPIDevolvido, "0.00")) & vbCrLf
        ws_linha = ws_linha & "vPIS=" & TrocaPontoVirgula(Format(ws_TotalPis, "0.00")) & vbCrLf

        ws_linha = ws_linha & "vCOFINS=" & TrocaPontoVirgula(Format(ws_TotalCofins, "0.00")) & vbCrLf
        ws_linha = ws_linha & "vOutro=" & TrocaPontoVirgula(Format(Fatura.Despesa, "0.00")) & vbCrLf
        ' vFCPST and vFCPSTRet use Format alone, without TrocaPontoVirgula.
        ws_linha = ws_linha & "vFCPST=" & Format(Fatura.vFCPST, "0.00") & vbCrLf
        ws_linha = ws_linha & "vFCPSTRet=" & Format(Fatura.vFCPSTRet, "0.00") & vbCrLf
        ' FormatNumber groups digits by the current culture before TrocaPontoVirgula, e.g. 1234.5
        ' gives "1,234.50" where a comma groups thousands.
        ws_linha = ws_linha & "vNF=" & TrocaPontoVirgula(FormatNumber(Fatura.TotalNota, 2)) & vbCrLf
        ws_linha = ws_linha & "vTotTrib=" & TrocaPontoVirgula(Trim(Format(Fatura.vTotTrib, "0.00"))) & vbCrLf

        ' ZerarCest "S" zeroes vFCPUFDest and vICMSUFRemet, and IdDest "3" writes only the product
        ' and invoice values. Otherwise, an RJ same-state sale writes vFCP, and every other case
        ' writes the interstate FCP/ICMS fields, with vBCFCPUFDest taken from BaseSubst.
        If UCase(Trim(CaixaModulo.Fu_le_Meuini("NotaFiscal", "ZerarCest", 20))) = "S" Then
            ws_linha = ws_linha & "vFCPUFDest=0" & vbCrLf
            ws_linha = ws_linha & "vICMSUFRemet=0" & vbCrLf
            ws_linha = ws_linha & "ValorProduto=" & TrocaPontoVirgula(Format((Fatura.TotalProdutos + ws_TotalIcmsST) - ws_valorproduto, "0.00")) & vbCrLf
            ws_linha = ws_linha & "ValorNota=" & TrocaPontoVirgula(Fatura.TotalNota) & vbCrLf

            ws_linha = ws_linha & "" & vbCrLf

        ElseIf IdDest = "3" Then
            ws_linha = ws_linha & "ValorProduto=" & TrocaPontoVirgula(Format((Fatura.TotalProdutos + ws_TotalIcmsST) - ws_valorproduto, "0.00")) & vbCrLf
            ws_linha = ws_linha & "ValorNota=" & TrocaPontoVirgula(Format(Fatura.TotalNota, "0.00")) & vbCrLf

            ws_linha = ws_linha & "" & vbCrLf
        Else
            If Empresa.Estado.Trim.ToUpper = "RJ" Then
                If Endereço.Estado = Empresa.Estado.Trim Then
                    ws_linha = ws_linha & "vFCP=" & TrocaPontoVirgula(Format(Fatura.vFCPUFDest, "0.00")) & vbCrLf
                Else
                    ws_linha = ws_linha & "vBCFCPUFDest=" & TrocaPontoVirgula(Format(Fatura.BaseSubst, "0.00")) & vbCrLf
                    ws_linha = ws_linha & "vFCPUFDest=" & TrocaPontoVirgula(Format(Fatura.vFCPUFDest, "0.00")) & vbCrLf
                    ws_linha = ws_linha & "vICMSUFDest=" & TrocaPontoVirgula(Format(Fatura.vICMSUFDest, "0.00")) & vbCrLf
                    ws_linha = ws_linha & "vICMSUFRemet=" & TrocaPontoVirgula(Format(Fatura.vICMSUFRemet, "0.00")) & vbCrLf
                End If
            Else
                ws_linha = ws_linha & "vBCFCPUFDest=" & TrocaPontoVirgula(Format(Fatura.BaseSubst, "0.00")) & vbCrLf
                ws_linha = ws_linha & "vFCPUFDest=" & TrocaPontoVirgula(Format(Fatura.vFCPUFDest, "0.00")) & vbCrLf
                ws_linha = ws_linha & "vICMSUFDest=" & TrocaPontoVirgula(Format(Fatura.vICMSUFDest, "0.00")) & vbCrLf
                ws_linha = ws_linha & "vICMSUFRemet=" & TrocaPontoVirgula(Format(Fatura.vICMSUFRemet, "0.00")) & vbCrLf
            End If

            ' Here ValorProduto and ValorNota pass the raw numbers to TrocaPontoVirgula without
            ' Format.
            ws_linha = ws_linha & "ValorProduto=" & TrocaPontoVirgula((Fatura.TotalProdutos + ws_TotalIcmsST) - ws_valorproduto) & vbCrLf
            ws_linha = ws_linha & "ValorNota=" & TrocaPontoVirgula(Fatura.TotalNota) & vbCrLf

            ws_linha = ws_linha & "" & vbCrLf
        End If

        'XXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXXX

        'XXXXXXXXXXXXXXXXXXX-> INICIO DO MODULO REFORMA TRIBUTÁRIA
        If CaixaModulo.Fu_le_Meuini("PDV", "ReformaTributaria", 3).Trim.ToUpper = "S" Then
            ' Invoice-level reform totals: vIBSUF repeats IBS_vIBS, while the municipal IBS and
            ' vIS are fixed at 0.
            ws_linha = ws_linha & "" & vbCrLf
            ws_linha = ws_linha & "[ISTot]" & vbCrLf
            ws_linha = ws_linha & "vIS=0" & vbCrLf
            ws_linha = ws_linha & "" & vbCrLf
            ws_linha = ws_linha & "[IBSCBSTot]" & vbCrLf
            ws_linha = ws_linha & "vBCIBSCBS=" & TrocaPontoVirgula(Format(Fatura.IBSCBS_vBCIBSCBS, "0.00")) & vbCrLf
            ws_linha = ws_linha & "" & vbCrLf

            ws_linha = ws_linha & "[gIBS]" & vbCrLf
            ws_linha = ws_linha & "vIBS=" & TrocaPontoVirgula(Format(Fatura.IBS_vIBS, "0.00")) & vbCrLf
            ws_linha = ws_linha & "vCredPres=0" & vbCrLf
            ws_linha = ws_linha & "vCredPresCondSus=0" & vbCrLf
            ws_linha = ws_linha & "" & vbCrLf

            ws_linha = ws_linha & "[gIBSUFTot]" & vbCrLf
            ws_linha = ws_linha & "vDif=0" & vbCrLf
            ws_linha = ws_linha & "vDevTrib=0" & vbCrLf
            ws_linha = ws_linha & "vIBSUF=" & TrocaPontoVirgula(Format(Fatura.IBS_vIBS, "0.00")) & vbCrLf
            ws_linha = ws_linha & "" & vbCrLf

            ws_linha = ws_linha & "[gIBSMunTot]" & vbCrLf
            ws_linha = ws_linha & "vDif=0" & vbCrLf
            ws_linha = ws_linha & "vDevTrib=0" & vbCrLf
            ws_linha = ws_linha & "vIBSMun=0" & vbCrLf
            ws_linha = ws_linha & "" & vbCrLf

            ws_linha = ws_linha & "[gCBSTot]" & vbCrLf
            ws_linha = ws_linha & "vDif=0" & vbCrLf
            ws_linha = ws_linha & "vDevTrib=0" & vbCrLf
            ws_linha = ws_linha & "vCBS=" & TrocaPontoVirgula(Format(Fatura.CBSTot_vCBS, "0.00")) & vbCrLf
            ws_linha = ws_linha & "vCredPres=0" & vbCrLf
            ws_linha = ws_linha & "" & vbCrLf
        End If

        'XXXXXXXXXXXXXXXXXXX-> FIM DO MODULO REFORMA TRIBUTÁRIA


        'LINHA DE TRANSPORTADORES
        ws_linha = ws_linha & "[Transportador]" & vbCrLf
        ' The carrier section always carries modFrete 9.
        ws_linha = ws_linha & "modFrete = 9" & vbCrLf
        ws_linha = ws_linha & "" & vbCrLf

        ' Payment records are looked up by the number of the first entry in ListadePedidos.
        caixax = Ocaixa.ConsultarcaixaPorDocumento(ListadePedidos.Item(0).número)
        If Not caixax Is Nothing Then

            ' Section names are "[PAG00" plus j + 1 with no padding: j = 0 gives [PAG001] and j =
            ' 9 gives [PAG0010].
            For j As Integer = 0 To caixax.Count - 1

                ws_linha = ws_linha & "[PAG00" & j + 1 & "]" & vbCrLf
                ' Select Case True runs the first Case whose test is true, so order decides
                ' ambiguous text: a description containing both "CREDITO" and "PIX" is written as
                ' tpag 03. Text with none of the listed words falls to Case Else and is written as
                ' 01.
                Select Case True
                    Case caixax.Item(j).Recebimento.ToUpper.Contains("DINHEIRO")
                        ws_linha = ws_linha & "tpag =01" & vbCrLf
                        ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax.Item(j).valor, "0.00")) & vbCrLf
                    Case caixax.Item(j).Recebimento.ToUpper.Contains("CHEQUE")
                        ws_linha = ws_linha & "tpag =02" & vbCrLf
                        ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax.Item(j).valor, "0.00")) & vbCrLf
                    ' Credit and debit payments also write indPag 1, tpIntegra 2, a blank cnpj,
                    ' the first two characters of Credenciadora as tBand, and the authorization
                    ' code.
                    Case caixax.Item(j).Recebimento.ToUpper.Contains("CRÉDITO"), caixax.Item(j).Recebimento.ToUpper.Contains("CREDITO")
                        ws_linha = ws_linha & "tpag =03" & vbCrLf
                        ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax.Item(j).valor, "0.00")) & vbCrLf
                        ws_linha = ws_linha & "indPag =1" & vbCrLf
                        ws_linha = ws_linha & "tpIntegra =2" & vbCrLf
                        ws_linha = ws_linha & "cnpj=" & vbCrLf
                        ws_linha = ws_linha & "tBand=" & Mid(caixax.Item(j).Credenciadora, 1, 2) & vbCrLf
                        ws_linha = ws_linha & "cAut=" & caixax.Item(j).Autorização & vbCrLf
                    Case caixax.Item(j).Recebimento.ToUpper.Contains("DÉBITO"), caixax.Item(j).Recebimento.ToUpper.Contains("DEBITO")
                        ws_linha = ws_linha & "tpag =04" & vbCrLf
                        ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax.Item(j).valor, "0.00")) & vbCrLf
                        ws_linha = ws_linha & "indPag =1" & vbCrLf
                        ws_linha = ws_linha & "tpIntegra =2" & vbCrLf
                        ws_linha = ws_linha & "cnpj=" & vbCrLf
                        ws_linha = ws_linha & "tBand=" & Mid(caixax.Item(j).Credenciadora, 1, 2) & vbCrLf
                        ws_linha = ws_linha & "cAut=" & caixax.Item(j).Autorização & vbCrLf
                    Case caixax.Item(j).Recebimento.ToUpper.Contains("BOLETO")
                        ws_linha = ws_linha & "tpag =15" & vbCrLf
                        ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax.Item(j).valor, "0.00")) & vbCrLf
                    Case caixax.Item(j).Recebimento.ToUpper.Contains("DEPÓSITO"), caixax.Item(j).Recebimento.ToUpper.Contains("DEPOSITO")
                        ws_linha = ws_linha & "tpag =16" & vbCrLf
                        ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax.Item(j).valor, "0.00")) & vbCrLf
                    Case caixax.Item(j).Recebimento.ToUpper.Contains("PIX")
                        ws_linha = ws_linha & "tpag =20" & vbCrLf
                        ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax.Item(j).valor, "0.00")) & vbCrLf
                    Case caixax.Item(j).Recebimento.ToUpper.Contains("TRANSFERÊNCIA"), caixax.Item(j).Recebimento.ToUpper.Contains("TRANSFERENCIA")
                        ws_linha = ws_linha & "tpag =18" & vbCrLf
                        ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax.Item(j).valor, "0.00")) & vbCrLf
                    ' PENDENTE writes vPag as the literal "0,00", whatever the record's value.
                    Case caixax.Item(j).Recebimento.ToUpper.Contains("PENDENTE")
                        ws_linha = ws_linha & "tpag =91" & vbCrLf
                        ws_linha = ws_linha & "vPag =0,00" & vbCrLf
                    Case Else
                        ws_linha = ws_linha & "tpag =01" & vbCrLf
                        ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(caixax.Item(j).valor, "0.00")) & vbCrLf
                End Select
                ws_linha = ws_linha & "" & vbCrLf
            Next

        Else

            ' Without payment records, a single PAG001 with tpag 01 carries the first order's
            ' value.
            ws_linha = ws_linha & "[PAG001]" & vbCrLf
            ws_linha = ws_linha & "tpag =01" & vbCrLf
            ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(ListadePedidos.Item(0).valor, "0.00")) & vbCrLf
        End If

        ws_linha = ws_linha & "" & vbCrLf

        ' When ST-base items were found and MensagemOperacaoPropria is not "N", Obs gets the base
        ' and base x internal rate / 100. Format "##.00" drops the leading zero, e.g. a base of 3
        ' at 18% gives ".54".
        If Val(ws_TotalBcIcms) > 0 Then
            If Trim(CaixaModulo.Fu_le_Meuini("notafiscal", "MensagemOperacaoPropria", 3)) <> "N" Then
                If Val(ws_TotalBcIcms) > 0 Then
                    PdvModulo.Obs = PdvModulo.Obs & " Base de ICMS = R$ " & Format(ws_TotalBcIcms, "##0.00") & " "
                    PdvModulo.Obs = PdvModulo.Obs & " ICMS Op.Propria = R$ " & Format((ws_TotalBcIcms * ws_AliquotaInterna) / 100, "##.00")
                End If
            End If
        End If

        ' Obs always ends with the approximate-tax text built from Fatura.vTotTrib, followed by
        ' the SAT/MensagemFixa setting.
        PdvModulo.Obs = PdvModulo.Obs & " - Valor Aproximado dos Tributos Conforme Lei Nº 12.741/2012 R$ " & Format(Fatura.vTotTrib, "0.00") & " Fonte: IBPT - "
        PdvModulo.Obs = PdvModulo.Obs & " " & CaixaModulo.Fu_le_Meuini("SAT", "MensagemFixa", 50).Trim
        If ws_dadosadicionais <> "" Then
            PdvModulo.Obs = PdvModulo.Obs & ws_dadosadicionais
        End If
        ws_dadosadicionais = ""

        ws_linha = ws_linha & "[DadosAdicionais]" & vbCrLf
        ws_linha = ws_linha & "infAdFisco=" & ws_dadosadicionais & vbCrLf

        ' infCpl joins NotaFiscal/MensagemFixa, Obs, the reduced-ICMS message and the first
        ' order's note. It has no line ending of its own, so the empty append after it must stay,
        ' or the next section header would run onto this line.
        ws_linha = ws_linha & "infCpl=" & Trim(CaixaModulo.Fu_le_Meuini("Notafiscal", "MensagemFixa", 900)) & " - " & Trim(PdvModulo.Obs) & " " & ws_ObsIcmsRed & " " & ListadePedidos.Item(0).obs.Trim

        '----------------------------- Exportar


        ws_linha = ws_linha & "" & vbCrLf
        ' The export section for IdDest "3" uses the company's state and city for the exit and
        ' dispatch places.
        If IdDest = "3" Then
            ws_linha = ws_linha & "[Exporta]" & vbCrLf
            ws_linha = ws_linha & "UFSaidaPais =" & SubstituiAcentos(Empresa.Estado) & vbCrLf
            ws_linha = ws_linha & "xLocExporta =" & SubstituiAcentos(Empresa.Cidade) & vbCrLf
            ws_linha = ws_linha & "xLocDespacho =" & SubstituiAcentos(Empresa.Cidade) & vbCrLf
        End If

        ' ResponsavelTecnico "S" adds the technical-contact section with fixed values.
        If CaixaModulo.Fu_le_Meuini("NotaFiscal", "ResponsavelTecnico", 3).Trim.ToUpper = "S" Then
            ws_linha = ws_linha & vbCrLf
            ws_linha = ws_linha & "[infRespTec]" & vbCrLf
            ws_linha = ws_linha & "cnpj=00000000000000" & vbCrLf
            ws_linha = ws_linha & "xContato = Suporte Tecnico" & vbCrLf
            ws_linha = ws_linha & "email = suporte@softhouse.example" & vbCrLf
            ws_linha = ws_linha & "fone = 1100000000" & vbCrLf
        End If

        ws_TotalNota = 0
        ws_TotalDoIcmsParaExp = ws_TotalDoIcmsParaExp + ws_calcbasedeICMS
        i = i + 1

        ' The file goes to App_Path\NFE\<number>.txt. A write failure shows a message and leaves
        ' ws_erro at 1.
        Try
            ' Zeroing first means a successful write ends with ws_erro at 0, even after an earlier
            ' failed call.
            ws_erro = 0
            LogSefaz.log(ws_linha, CaixaModulo.App_Path() & "\NFE\" & Trim(NúmeroDaNota) & ".txt")
        Catch ex As Exception
            MsgBox("Erro Gerando Arquivo Txt. " & Err.Description)
            ws_erro = 1

        End Try

    End Function

End Class
End Namespace
