// Stand-in for the NFe/DFe library's services (NFe.Servicos): builds the enviNFe message and reads the retEnviNFe reply.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Linq;
using DFe.Classes.Entidades;
using DFe.Classes.Flags;
using NFe.Classes.Protocolo;
using NFe.Classes.Servicos.Autorizacao;
using NFe.Classes.Servicos.Tipos;
using NFe.Utils;

namespace NFe.Servicos.Retorno
{
    public class RetornoNFeAutorizacao
    {
        internal RetornoNFeAutorizacao(string envioStr, string retornoStr, retEnviNFe retorno)
        {
            EnvioStr = envioStr;
            RetornoStr = retornoStr;
            Retorno = retorno;
        }

        internal string EnvioStr { get; }
        internal string RetornoStr { get; }
        public retEnviNFe Retorno { get; }
    }
}

namespace NFe.Servicos
{
    using Retorno;

    public class ServicosNFe
    {
        private readonly ConfiguracaoServico _cfg;

        public ServicosNFe(ConfiguracaoServico cFgServico)
        {
            _cfg = cFgServico ?? throw new ArgumentNullException(nameof(cFgServico));
        }

        /// <summary>Envia o lote ao serviço NFeAutorizacao4 da SEFAZ (aqui, o autorizador local) e lê a resposta.</summary>
        public RetornoNFeAutorizacao NFeAutorizacao(int idLote, IndicadorSincronizacao indSinc, List<global::NFe.Classes.NFe> nFes, bool compactarMensagem = false)
        {
            var ns = XmlNFe.Ns;
            // compactarMensagem is ignored and the message always goes out as plain text, whereas
            // the library compresses it when the flag is true.
            var envio = new XElement(ns + "enviNFe", new XAttribute("versao", Conversao.VersaoServicoParaString(_cfg.VersaoNFeAutorizacao)),
                new XElement(ns + "idLote", idLote), new XElement(ns + "indSinc", (int)indSinc),
                nFes.Select(n => XmlNFe.NFe(n, true)));
            var envioStr = XmlNFe.Texto(envio);
            var retornoStr = AutorizadorSefaz.Receber(envioStr, _cfg.tpAmb, _cfg.cUF);
            return new RetornoNFeAutorizacao(envioStr, retornoStr, Ler(retornoStr));
        }

        /// <summary>
        /// Reads the reply by hand instead of through XmlSerializer as the library does, so a
        /// missing tpAmb, cStat, cUF or dhRecbto throws rather than leaving a default value.
        /// </summary>
        private static retEnviNFe Ler(string xml)
        {
            var ns = XmlNFe.Ns;
            var r = XElement.Parse(xml);
            string V(XElement e, string n) => e.Element(ns + n)?.Value;
            var ret = new retEnviNFe
            {
                versao = (string)r.Attribute("versao"),
                tpAmb = (TipoAmbiente)int.Parse(V(r, "tpAmb")),
                verAplic = V(r, "verAplic"),
                cStat = int.Parse(V(r, "cStat")),
                xMotivo = V(r, "xMotivo"),
                cUF = (Estado)int.Parse(V(r, "cUF")),
                dhRecbto = DateTimeOffset.Parse(V(r, "dhRecbto"), CultureInfo.InvariantCulture)
            };
            var inf = r.Element(ns + "protNFe")?.Element(ns + "infProt");
            if (inf != null)
                ret.protNFe = new protNFe
                {
                    versao = (string)r.Element(ns + "protNFe").Attribute("versao"),
                    infProt = new infProt
                    {
                        tpAmb = (TipoAmbiente)int.Parse(V(inf, "tpAmb")),
                        verAplic = V(inf, "verAplic"),
                        chNFe = V(inf, "chNFe"),
                        dhRecbto = DateTimeOffset.Parse(V(inf, "dhRecbto"), CultureInfo.InvariantCulture),
                        nProt = V(inf, "nProt"),
                        digVal = V(inf, "digVal"),
                        cStat = int.Parse(V(inf, "cStat")),
                        xMotivo = V(inf, "xMotivo")
                    }
                };
            return ret;
        }
    }
}
