// Stand-in for the NFe/DFe library's utilities: service settings, signing (SignedXml), QR code URL of the NFC-e.
using System;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using DFe.Classes.Entidades;
using DFe.Classes.Flags;
using DFe.Utils;
using NFe.Classes.Informacoes.Identificacao.Tipos;
using NFe.Classes.Servicos.Tipos;

namespace NFe.Utils
{
    public enum VersaoQrCode
    {
        QrCodeVersao1 = 100,
        V100 = 100,
        QrCodeVersao2 = 2
    }

    public enum TipoUrlConsultaPublica
    {
        UrlConsulta = 0,
        UrlQrCode = 1
    }

    public class ConfiguracaoServico
    {
        public TipoAmbiente tpAmb { get; set; }
        public TipoEmissao tpEmis { get; set; }
        public Estado cUF { get; set; }
        public VersaoServico VersaoNFeAutorizacao { get; set; }
        public VersaoServico VersaoLayout { get; set; }
        /// <summary>
        /// Setting this does not fill in the service versions here: VersaoNFeAutorizacao must be
        /// set directly, and at its default 0 Conversao throws; in the library, with this true,
        /// setting VersaoLayout sets the service versions.
        /// </summary>
        public bool DefineVersaoServicosAutomaticamente { get; set; }
        public ModeloDocumento ModeloDocumento { get; set; }
        /// <summary>
        /// Nothing in these stubs reads DiretorioSchemas, TimeOut or ProtocoloDeSeguranca; the
        /// library uses them for schema validation, the web-service timeout and the TLS setting.
        /// </summary>
        public string DiretorioSchemas { get; set; }
        public int TimeOut { get; set; }
        public SecurityProtocolType ProtocoloDeSeguranca { get; set; }
        public ConfiguracaoCertificado Certificado { get; set; } = new ConfiguracaoCertificado();
    }

    public static class Conversao
    {
        public static string VersaoServicoParaString(VersaoServico versao)
        {
            switch (versao)
            {
                case VersaoServico.Versao400: return "4.00";
            }
            // Only 4.00 maps to text, and any other value, including an unset 0, throws; the
            // library also converts the older versions.
            throw new ArgumentOutOfRangeException(nameof(versao));
        }
    }

    /// <summary>Chave de acesso de 44 dígitos e seu dígito verificador (módulo 11, pesos 2 a 9).</summary>
    internal static class ChaveAcesso
    {
        internal static string Gerar(global::NFe.Classes.NFe nfe)
        {
            var ide = nfe.infNFe.ide;
            var cnpj = new string((nfe.infNFe.emit?.CNPJ ?? "").Where(char.IsDigit).ToArray());
            var chave43 = ((int)ide.cUF).ToString("00") + ide.dhEmi.ToString("yyMM") + cnpj.PadLeft(14, '0') + ((int)ide.mod).ToString("00")
                + ide.serie.ToString("000") + ide.nNF.ToString("000000000") + ((int)ide.tpEmis).ToString("0") + (ide.cNF ?? "").PadLeft(8, '0');
            if (chave43.Length != 43)
                throw new InvalidOperationException("Não foi possível montar a chave de acesso: " + chave43);
            ide.cDV = DigitoVerificador(chave43);
            return chave43 + ide.cDV;
        }

        internal static int DigitoVerificador(string chave43)
        {
            int soma = 0, peso = 2;
            for (int i = chave43.Length - 1; i >= 0; i--)
            {
                soma += (chave43[i] - '0') * peso;
                peso = peso == 9 ? 2 : peso + 1;
            }
            int dv = 11 - soma % 11;
            return dv >= 10 ? 0 : dv;
        }
    }

    /// <summary>Assinatura XMLDSig do infNFe (RSA-SHA1, enveloped + C14N), como pede o leiaute da NF-e.</summary>
    internal static class Assinatura
    {
        internal static XElement Assinar(XElement nfeSemAssinatura, string id, System.Security.Cryptography.X509Certificates.X509Certificate2 cert)
        {
            var doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(nfeSemAssinatura.ToString(SaveOptions.DisableFormatting));
            var signed = new SignedXml(doc) { SigningKey = System.Security.Cryptography.X509Certificates.RSACertificateExtensions.GetRSAPrivateKey(cert) };
            signed.SignedInfo.SignatureMethod = SignedXml.XmlDsigRSASHA1Url;
            signed.SignedInfo.CanonicalizationMethod = SignedXml.XmlDsigCanonicalizationUrl;
            var reference = new Reference("#" + id) { DigestMethod = SignedXml.XmlDsigSHA1Url };
            reference.AddTransform(new XmlDsigEnvelopedSignatureTransform());
            reference.AddTransform(new XmlDsigC14NTransform());
            signed.AddReference(reference);
            var keyInfo = new KeyInfo();
            keyInfo.AddClause(new KeyInfoX509Data(cert));
            signed.KeyInfo = keyInfo;
            signed.ComputeSignature();
            return XElement.Parse(signed.GetXml().OuterXml);
        }
    }

    /// <summary>Escreve o XML da NF-e no leiaute 4.00 (ordem, códigos e casas decimais do leiaute).</summary>
    internal static class XmlNFe
    {
        internal static readonly XNamespace Ns = "http://www.portalfiscal.inf.br/nfe";

        internal static string Texto(XElement e) => e.ToString(SaveOptions.DisableFormatting);

        static string V2(decimal v) => v.ToString("0.00", System.Globalization.CultureInfo.InvariantCulture);
        static string V4(decimal v) => v.ToString("0.0000", System.Globalization.CultureInfo.InvariantCulture);
        static string V10(decimal v) => v.ToString("0.00########", System.Globalization.CultureInfo.InvariantCulture);
        static string Data(DateTimeOffset d) => d.ToString("yyyy-MM-dd'T'HH:mm:sszzz", System.Globalization.CultureInfo.InvariantCulture);
        static XElement E(string nome, object valor) => valor == null || valor as string == "" ? null : new XElement(Ns + nome, valor);

        internal static XElement NFe(global::NFe.Classes.NFe nfe, bool comAssinatura)
        {
            var e = new XElement(Ns + "NFe", InfNFe(nfe.infNFe));
            if (comAssinatura && nfe.infNFeSupl != null)
                e.Add(new XElement(Ns + "infNFeSupl", E("qrCode", nfe.infNFeSupl.qrCode), E("urlChave", nfe.infNFeSupl.urlChave)));
            if (comAssinatura && nfe.Signature != null)
                e.Add(new XElement(nfe.Signature));
            return e;
        }

        internal static XElement NfeProc(global::NFe.Classes.nfeProc proc)
        {
            var inf = proc.protNFe?.infProt;
            return new XElement(Ns + "nfeProc", new XAttribute("versao", proc.versao ?? "4.00"),
                NFe(proc.NFe, true),
                proc.protNFe == null ? null : new XElement(Ns + "protNFe", new XAttribute("versao", proc.protNFe.versao ?? proc.versao ?? "4.00"),
                    inf == null ? null : new XElement(Ns + "infProt",
                        E("tpAmb", (int)inf.tpAmb), E("verAplic", inf.verAplic), E("chNFe", inf.chNFe), E("dhRecbto", Data(inf.dhRecbto)),
                        E("nProt", inf.nProt), E("digVal", inf.digVal), E("cStat", inf.cStat), E("xMotivo", inf.xMotivo))));
        }

        /// <summary>
        /// Writes by hand only the groups that these stub classes carry, unlike the library, which
        /// serializes its full model; null or empty values are dropped, and vDesc, vOutro and the
        /// interstate ICMS totals appear only when above zero.
        /// </summary>
        static XElement InfNFe(global::NFe.Classes.Informacoes.infNFe inf)
        {
            var ide = inf.ide;
            var e = new XElement(Ns + "infNFe", new XAttribute("versao", inf.versao ?? "4.00"));
            if (!string.IsNullOrEmpty(inf.Id)) e.Add(new XAttribute("Id", inf.Id));
            e.Add(new XElement(Ns + "ide",
                E("cUF", (int)ide.cUF), E("cNF", ide.cNF), E("natOp", ide.natOp), E("mod", (int)ide.mod), E("serie", ide.serie),
                E("nNF", ide.nNF), E("dhEmi", Data(ide.dhEmi)), E("tpNF", (int)ide.tpNF), E("idDest", (int)ide.idDest),
                E("cMunFG", ide.cMunFG), E("tpImp", (int)ide.tpImp), E("tpEmis", (int)ide.tpEmis), E("cDV", ide.cDV),
                E("tpAmb", (int)ide.tpAmb), E("finNFe", (int)ide.finNFe), E("indFinal", (int)ide.indFinal), E("indPres", (int)ide.indPres),
                E("procEmi", (int)ide.procEmi), E("verProc", ide.verProc),
                ide.dhCont == null ? null : E("dhCont", Data(ide.dhCont.Value)), E("xJust", ide.xJust)));
            var emit = inf.emit;
            if (emit != null)
                e.Add(new XElement(Ns + "emit", E("CNPJ", emit.CNPJ), E("xNome", emit.xNome), E("xFant", emit.xFant),
                    emit.enderEmit == null ? null : new XElement(Ns + "enderEmit", E("xLgr", emit.enderEmit.xLgr), E("nro", emit.enderEmit.nro),
                        E("xBairro", emit.enderEmit.xBairro), E("cMun", emit.enderEmit.cMun), E("xMun", emit.enderEmit.xMun), E("UF", emit.enderEmit.UF),
                        E("CEP", emit.enderEmit.CEP), E("cPais", emit.enderEmit.cPais), E("xPais", emit.enderEmit.xPais)),
                    E("IE", emit.IE), E("CRT", (int)emit.CRT)));
            var dest = inf.dest;
            if (dest != null)
                e.Add(new XElement(Ns + "dest", E("CNPJ", dest.CNPJ), E("CPF", dest.CPF), E("xNome", dest.xNome),
                    dest.enderDest == null ? null : new XElement(Ns + "enderDest", E("xLgr", dest.enderDest.xLgr), E("nro", dest.enderDest.nro),
                        E("xBairro", dest.enderDest.xBairro), E("cMun", dest.enderDest.cMun), E("xMun", dest.enderDest.xMun), E("UF", dest.enderDest.UF),
                        E("CEP", dest.enderDest.CEP), E("cPais", dest.enderDest.cPais), E("xPais", dest.enderDest.xPais)),
                    E("indIEDest", (int)dest.indIEDest)));
            foreach (var det in inf.det)
            {
                var p = det.prod;
                e.Add(new XElement(Ns + "det", new XAttribute("nItem", det.nItem),
                    new XElement(Ns + "prod", E("cProd", p.cProd), E("cEAN", p.cEAN), E("xProd", p.xProd), E("NCM", p.NCM), E("CEST", p.CEST),
                        E("CFOP", p.CFOP), E("uCom", p.uCom), E("qCom", V4(p.qCom)), E("vUnCom", V10(p.vUnCom)), E("vProd", V2(p.vProd)),
                        E("cEANTrib", p.cEANTrib), E("uTrib", p.uTrib), E("qTrib", V4(p.qTrib)), E("vUnTrib", V10(p.vUnTrib)),
                        p.vDesc > 0 ? E("vDesc", V2(p.vDesc.Value)) : null, p.vOutro > 0 ? E("vOutro", V2(p.vOutro.Value)) : null,
                        E("indTot", (int)p.indTot)),
                    det.imposto == null ? null : new XElement(Ns + "imposto",
                        det.imposto.vTotTrib == null ? null : E("vTotTrib", V2(det.imposto.vTotTrib.Value)),
                        det.imposto.ICMS?.TipoICMS == null ? null : new XElement(Ns + "ICMS", Icms(det.imposto.ICMS.TipoICMS)))));
            }
            var t = inf.total?.ICMSTot;
            if (t != null)
                e.Add(new XElement(Ns + "total", new XElement(Ns + "ICMSTot",
                    E("vBC", V2(t.vBC)), E("vICMS", V2(t.vICMS)), E("vICMSDeson", V2(t.vICMSDeson)),
                    t.vFCPUFDest > 0 ? E("vFCPUFDest", V2(t.vFCPUFDest.Value)) : null, t.vICMSUFDest > 0 ? E("vICMSUFDest", V2(t.vICMSUFDest.Value)) : null,
                    t.vICMSUFRemet > 0 ? E("vICMSUFRemet", V2(t.vICMSUFRemet.Value)) : null,
                    E("vFCP", V2(t.vFCP)), E("vBCST", V2(t.vBCST)), E("vST", V2(t.vST)), E("vFCPST", V2(t.vFCPST)), E("vFCPSTRet", V2(t.vFCPSTRet)),
                    E("vProd", V2(t.vProd)), E("vFrete", V2(t.vFrete)), E("vSeg", V2(t.vSeg)), E("vDesc", V2(t.vDesc)), E("vII", V2(t.vII)),
                    E("vIPI", V2(t.vIPI)), E("vIPIDevol", V2(t.vIPIDevol)), E("vPIS", V2(t.vPIS)), E("vCOFINS", V2(t.vCOFINS)),
                    E("vOutro", V2(t.vOutro)), E("vNF", V2(t.vNF)), t.vTotTrib == null ? null : E("vTotTrib", V2(t.vTotTrib.Value)))));
            if (inf.transp != null)
                e.Add(new XElement(Ns + "transp", E("modFrete", (int)inf.transp.modFrete)));
            if (inf.pag != null)
                foreach (var pag in inf.pag)
                    e.Add(new XElement(Ns + "pag", pag.detPag?.Select(d => new XElement(Ns + "detPag",
                        E("tPag", ((int)d.tPag).ToString("00")), E("vPag", V2(d.vPag)),
                        d.card == null ? null : new XElement(Ns + "card", E("tpIntegra", (int)d.card.tpIntegra), E("cAut", d.card.cAut))))));
            return e;
        }

        static XElement Icms(global::NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.ICMSBasico icms)
        {
            switch (icms)
            {
                case global::NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.ICMS00 i:
                    return new XElement(Ns + "ICMS00", E("orig", (int)i.orig), E("CST", ((int)i.CST).ToString("00")), E("modBC", (int)i.modBC),
                        E("vBC", V2(i.vBC)), E("pICMS", V4(i.pICMS)), E("vICMS", V2(i.vICMS)));
                case global::NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.ICMS20 i:
                    return new XElement(Ns + "ICMS20", E("orig", (int)i.orig), E("CST", ((int)i.CST).ToString("00")), E("modBC", (int)i.modBC),
                        E("pRedBC", V4(i.pRedBC)), E("vBC", V2(i.vBC)), E("pICMS", V4(i.pICMS)), E("vICMS", V2(i.vICMS)));
                case global::NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.ICMS40 i:
                    return new XElement(Ns + "ICMS40", E("orig", (int)i.orig), E("CST", ((int)i.CST).ToString("00")));
                case global::NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.ICMS90 i:
                    return new XElement(Ns + "ICMS90", E("orig", (int)i.orig), E("CST", ((int)i.CST).ToString("00")));
                case global::NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.ICMSSN102 i:
                    return new XElement(Ns + "ICMSSN102", E("orig", (int)i.orig), E("CSOSN", (int)i.CSOSN));
                case global::NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.ICMSSN500 i:
                    return new XElement(Ns + "ICMSSN500", E("orig", (int)i.orig), E("CSOSN", (int)i.CSOSN));
                case global::NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.ICMSSN900 i:
                    return new XElement(Ns + "ICMSSN900", E("orig", (int)i.orig), E("CSOSN", (int)i.CSOSN));
            }
            throw new NotSupportedException(icms.GetType().Name);
        }
    }
}

namespace NFe.Utils.NFe
{
    public static class ExtNFe
    {
        /// <summary>Preenche cDV e o Id ("NFe" + chave de acesso) e assina o infNFe com o certificado da configuração.</summary>
        public static global::NFe.Classes.NFe Assina(this global::NFe.Classes.NFe nfe, ConfiguracaoServico cfgServico = null)
        {
            // A null configuration throws here, whereas the library then falls back to its shared
            // ConfiguracaoServico instance.
            if (cfgServico == null) throw new ArgumentNullException(nameof(cfgServico));
            // The certificate is always looked up by serial in the current user's store, whatever
            // TipoCertificado says; the library can also load A1 files, byte arrays and A3
            // devices.
            var cert = cfgServico.Certificado.ObterCertificado();
            nfe.infNFe.Id = "NFe" + ChaveAcesso.Gerar(nfe);
            nfe.Signature = Assinatura.Assinar(XmlNFe.NFe(nfe, false), nfe.infNFe.Id, cert);
            return nfe;
        }

        public static string ObterXmlString(this global::NFe.Classes.NFe nfe) => XmlNFe.Texto(XmlNFe.NFe(nfe, true));
    }
}

namespace NFe.Utils.InformacoesSuplementares
{
    using global::NFe.Classes;

    public static class ExtinfNFeSupl
    {
        // Endereços publicados pelas SEFAZ para a consulta da NFC-e: (UF, ambiente) -> (QR Code, consulta pela chave).
        static readonly System.Collections.Generic.Dictionary<(Estado, TipoAmbiente), (string QrCode, string Chave)> Urls =
            new System.Collections.Generic.Dictionary<(Estado, TipoAmbiente), (string, string)>
            {
                { (Estado.SP, TipoAmbiente.Producao), ("https://www.nfce.fazenda.sp.gov.br/NFCeConsultaPublica/Paginas/ConsultaQRCode.aspx", "https://www.nfce.fazenda.sp.gov.br/consulta") },
                { (Estado.SP, TipoAmbiente.Homologacao), ("https://www.homologacao.nfce.fazenda.sp.gov.br/NFCeConsultaPublica/Paginas/ConsultaQRCode.aspx", "https://www.homologacao.nfce.fazenda.sp.gov.br/consulta") },
                { (Estado.RS, TipoAmbiente.Producao), ("https://www.sefaz.rs.gov.br/NFCE/NFCE-COM.aspx", "www.sefaz.rs.gov.br/nfce/consulta") },
                { (Estado.RS, TipoAmbiente.Homologacao), ("https://www.sefaz.rs.gov.br/NFCE/NFCE-COM.aspx", "www.sefaz.rs.gov.br/nfce/consulta") },
            };

        /// <summary>Endereço de consulta pública da UF; infNFeSupl não é lido (pode ser null).</summary>
        public static string ObterUrl(this infNFeSupl infNFeSupl, TipoAmbiente tipoAmbiente, Estado estado, TipoUrlConsultaPublica tipoUrlConsultaPublica, VersaoServico versaoServico, VersaoQrCode versaoQrCode)
        {
            // Only SP and RS addresses are known, so any other state throws NotSupportedException;
            // the library has addresses for every state.
            if (!Urls.TryGetValue((estado, tipoAmbiente), out var url))
                throw new NotSupportedException("Endereço de consulta da NFC-e não cadastrado para a UF " + estado);
            return tipoUrlConsultaPublica == TipoUrlConsultaPublica.UrlQrCode ? url.QrCode : url.Chave;
        }

        /// <summary>
        /// QR Code versão 2: emissão normal "chave|2|tpAmb|idCSC|hash"; contingência
        /// "chave|2|tpAmb|dia|vNF|digVal(hex)|idCSC|hash"; hash = SHA-1 (hex maiúsculo) do texto anterior + CSC.
        /// </summary>
        public static string ObterUrlQrCode(this infNFeSupl infNFeSupl, global::NFe.Classes.NFe nfe, VersaoQrCode versaoQrCode, string cIdToken, string csc)
        {
            // Only version 2 is built; any other version throws NotSupportedException, while the
            // library also builds version 1 codes.
            if (versaoQrCode != VersaoQrCode.QrCodeVersao2) throw new NotSupportedException("Versão do QR Code: " + versaoQrCode);
            var ide = nfe.infNFe.ide;
            var chave = nfe.infNFe.Id.Substring(3);
            var idToken = int.Parse(cIdToken).ToString();
            string dados;
            if (ide.tpEmis == TipoEmissao.teNormal)
                dados = $"{chave}|2|{(int)ide.tpAmb}|{idToken}";
            else
            {
                var digVal = nfe.Signature?.Descendants(XName.Get("DigestValue", SignedXml.XmlDsigNamespaceUrl)).First().Value;
                var digHex = BitConverter.ToString(Encoding.UTF8.GetBytes(digVal ?? "")).Replace("-", "");
                dados = $"{chave}|2|{(int)ide.tpAmb}|{ide.dhEmi:dd}|{nfe.infNFe.total.ICMSTot.vNF.ToString("0.00", System.Globalization.CultureInfo.InvariantCulture)}|{digHex}|{idToken}";
            }
            string hash;
            using (var sha1 = SHA1.Create())
                hash = BitConverter.ToString(sha1.ComputeHash(Encoding.UTF8.GetBytes(dados + csc))).Replace("-", "");
            var url = ObterUrl(infNFeSupl, ide.tpAmb, ide.cUF, TipoUrlConsultaPublica.UrlQrCode, VersaoServico.Versao400, versaoQrCode);
            return url + "?p=" + dados + "|" + hash;
        }
    }
}

namespace NFe.Utils.Email
{
    /// <summary>Envio do XML por e-mail: não usado pelo PDV; só dá nome ao namespace que ele importa.</summary>
    internal static class ConfiguracaoEmail
    {
    }
}
