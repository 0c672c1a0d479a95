// Stand-in for the SEFAZ NFC-e authorisation web service (NFeAutorizacao4, synchronous): checks the lot it receives and answers retEnviNFe.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Threading;
using System.Xml;
using System.Xml.Linq;
using DFe.Classes.Entidades;
using DFe.Classes.Flags;
using NFe.Utils;

namespace NFe.Servicos
{
    /// <summary>
    /// Autoriza (cStat 100, com número de protocolo) a NFC-e bem formada e assinada cuja assinatura confere,
    /// e recusa com o código de rejeição da SEFAZ a que não estiver assim. Tudo é tirado do XML recebido.
    /// </summary>
    internal static class AutorizadorSefaz
    {
        const string VerAplic = "SEFAZ-STANDIN-4.00";
        /// <summary>
        /// Authorised keys are held only in this process's memory, so duplicates are caught only
        /// within one run, while the real service remembers every key it has authorised.
        /// </summary>
        static readonly HashSet<string> Autorizadas = new HashSet<string>();
        static long _sequencia = DateTime.UtcNow.Ticks / TimeSpan.TicksPerSecond % 1000000000L * 10;

        internal static string Receber(string enviNFe, TipoAmbiente ambiente, Estado uf)
        {
            var ns = XmlNFe.Ns;
            var agora = DateTimeOffset.Now;
            XmlDocument doc;
            XmlElement nfe;
            try
            {
                doc = new XmlDocument { PreserveWhitespace = true };
                doc.LoadXml(enviNFe);
                var nsm = new XmlNamespaceManager(doc.NameTable);
                nsm.AddNamespace("n", ns.NamespaceName);
                var nfes = doc.SelectNodes("/n:enviNFe/n:NFe", nsm);
                // Asynchronous lots (indSinc 0), which the real service accepts and answers with a
                // receipt, are also rejected here with 452.
                if (nfes.Count != 1 || doc.SelectSingleNode("/n:enviNFe/n:indSinc", nsm)?.InnerText != "1")
                    return Lote(ambiente, uf, agora, 452, "Rejeição: Solicitada resposta síncrona para Lote com mais de uma NF-e");
                nfe = (XmlElement)nfes[0];
            }
            catch (XmlException)
            {
                return Lote(ambiente, uf, agora, 225, "Rejeição: Falha no Schema XML do lote de NFe");
            }

            var x = XElement.Parse(nfe.OuterXml);
            var inf = x.Element(ns + "infNFe");
            var ide = inf?.Element(ns + "ide");
            string id = (string)inf?.Attribute("Id") ?? "";
            string chave = id.StartsWith("NFe") ? id.Substring(3) : "";
            var (cStat, xMotivo) = Verificar(nfe, inf, ide, id, chave, ambiente);

            string nProt = null;
            if (cStat == 100)
            {
                lock (Autorizadas)
                {
                    if (!Autorizadas.Add(chave))
                        (cStat, xMotivo) = (204, "Rejeição: Duplicidade de NF-e");
                }
                if (cStat == 100)
                    nProt = "1" + ((int)uf).ToString("00") + agora.ToString("yy") + (Interlocked.Increment(ref _sequencia) % 10000000000L).ToString("0000000000");
            }
            var digVal = x.Descendants(XName.Get("DigestValue", SignedXml.XmlDsigNamespaceUrl)).FirstOrDefault()?.Value;
            var ret = LoteElemento(ambiente, uf, agora, 104, "Lote processado");
            ret.Add(new XElement(ns + "protNFe", new XAttribute("versao", "4.00"),
                new XElement(ns + "infProt",
                    new XElement(ns + "tpAmb", (int)ambiente), new XElement(ns + "verAplic", VerAplic),
                    new XElement(ns + "chNFe", chave), new XElement(ns + "dhRecbto", agora.ToString("yyyy-MM-dd'T'HH:mm:sszzz")),
                    nProt == null ? null : new XElement(ns + "nProt", nProt),
                    digVal == null ? null : new XElement(ns + "digVal", digVal),
                    new XElement(ns + "cStat", cStat), new XElement(ns + "xMotivo", xMotivo))));
            return ret.ToString(SaveOptions.DisableFormatting);
        }

        static (int, string) Verificar(XmlElement nfe, XElement inf, XElement ide, string id, string chave, TipoAmbiente ambiente)
        {
            var ns = XmlNFe.Ns;
            // Beyond well-formed XML, only the version, model, environment, key, signature and
            // CNPJ base are checked. There is no XSD validation, no check of the issue date or
            // emitter registration, and cUF is never compared with uf, all of which SEFAZ checks.
            if (inf == null || ide == null || (string)inf.Attribute("versao") != "4.00")
                return (225, "Rejeição: Falha no Schema XML da NFe");
            string I(string n) => ide.Element(ns + n)?.Value ?? "";
            if (I("mod") != "65")
                return (226, "Rejeição: Código do modelo do documento fiscal difere de 65 (NFC-e)");
            if (I("tpAmb") != ((int)ambiente).ToString())
                return (252, "Rejeição: Ambiente informado diverge do Ambiente de recebimento");
            if (chave.Length != 44 || !chave.All(char.IsDigit))
                return (225, "Rejeição: Falha no Schema XML da NFe");
            if (ChaveAcesso.DigitoVerificador(chave.Substring(0, 43)).ToString() != chave.Substring(43) || I("cDV") != chave.Substring(43))
                return (253, "Rejeição: Digito Verificador da chave de acesso composta inválida");
            DateTimeOffset.TryParse(I("dhEmi"), out var dhEmi);
            var cnpj = inf.Element(ns + "emit")?.Element(ns + "CNPJ")?.Value ?? "";
            var montada = I("cUF").PadLeft(2, '0') + dhEmi.ToString("yyMM") + cnpj.PadLeft(14, '0') + I("mod") + I("serie").PadLeft(3, '0')
                + I("nNF").PadLeft(9, '0') + I("tpEmis") + I("cNF").PadLeft(8, '0') + I("cDV");
            if (montada != chave)
                return (502, "Rejeição: Erro na Chave de Acesso - Campo Id não corresponde à concatenação dos campos correspondentes");

            var nsm = new XmlNamespaceManager(nfe.OwnerDocument.NameTable);
            nsm.AddNamespace("ds", SignedXml.XmlDsigNamespaceUrl);
            var assinatura = (XmlElement)nfe.SelectSingleNode("ds:Signature", nsm);
            if (assinatura == null)
                return (225, "Rejeição: Falha no Schema XML da NFe (assinatura ausente)");
            var signed = new SignedXml(nfe.OwnerDocument);
            X509Certificate2 cert;
            try
            {
                signed.LoadXml(assinatura);
                var x509 = signed.KeyInfo.OfType<KeyInfoX509Data>().FirstOrDefault();
                cert = x509?.Certificates.Count > 0 ? (X509Certificate2)x509.Certificates[0] : null;
                if (cert == null)
                    return (290, "Rejeição: Certificado Assinatura inválido");
                if (signed.SignedInfo.References.Count != 1 || ((Reference)signed.SignedInfo.References[0]).Uri != "#" + id)
                    return (298, "Rejeição: Assinatura difere do padrão do Sistema");
                // With verifySignatureOnly set to true, only the signature is verified. The
                // certificate's chain, validity dates and revocation are not checked, while the
                // real service checks them before it authorises.
                if (!signed.CheckSignature(cert, true))
                    return (297, "Rejeição: Assinatura difere do calculado");
            }
            catch (System.Security.Cryptography.CryptographicException)
            {
                return (297, "Rejeição: Assinatura difere do calculado");
            }
            var digitosCert = new string(cert.Subject.Where(char.IsDigit).ToArray());
            if (cnpj.Length != 14 || !digitosCert.Contains(cnpj.Substring(0, 8)))
                return (213, "Rejeição: CNPJ-Base do Emitente difere do CNPJ-Base do Certificado Digital");
            return (100, "Autorizado o uso da NF-e");
        }

        static XElement LoteElemento(TipoAmbiente ambiente, Estado uf, DateTimeOffset agora, int cStat, string xMotivo)
        {
            var ns = XmlNFe.Ns;
            return new XElement(ns + "retEnviNFe", new XAttribute("versao", "4.00"),
                new XElement(ns + "tpAmb", (int)ambiente), new XElement(ns + "verAplic", VerAplic),
                new XElement(ns + "cStat", cStat), new XElement(ns + "xMotivo", xMotivo),
                new XElement(ns + "cUF", (int)uf), new XElement(ns + "dhRecbto", agora.ToString("yyyy-MM-dd'T'HH:mm:sszzz")));
        }

        static string Lote(TipoAmbiente ambiente, Estado uf, DateTimeOffset agora, int cStat, string xMotivo) =>
            LoteElemento(ambiente, uf, agora, cStat, xMotivo).ToString(SaveOptions.DisableFormatting);
    }
}
