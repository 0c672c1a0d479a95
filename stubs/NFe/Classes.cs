// Stand-in for the NFe/DFe library's object model of an NF-e/NFC-e (NFe.Classes.*), layout 4.00.
using System;
using System.Collections.Generic;
using System.Xml.Linq;
using DFe.Classes.Entidades;
using DFe.Classes.Flags;

namespace NFe.Classes
{
    /// <summary>
    /// Keeps the signature as an internal XElement set by Assina, whereas the library's NFe exposes
    /// a public, typed Signature object.
    /// </summary>
    public class NFe
    {
        public Informacoes.infNFe infNFe { get; set; }
        public infNFeSupl infNFeSupl { get; set; }
        /// <summary>Elemento Signature gerado por Assina.</summary>
        internal XElement Signature { get; set; }
    }

    public class infNFeSupl
    {
        public string qrCode { get; set; }
        public string urlChave { get; set; }
    }

    public class nfeProc
    {
        public string versao { get; set; }
        public NFe NFe { get; set; }
        public Protocolo.protNFe protNFe { get; set; }
    }
}

namespace NFe.Classes.Protocolo
{
    public class protNFe
    {
        public string versao { get; set; }
        public infProt infProt { get; set; }
    }

    public class infProt
    {
        public TipoAmbiente tpAmb { get; set; }
        public string verAplic { get; set; }
        public string chNFe { get; set; }
        public DateTimeOffset dhRecbto { get; set; }
        public string nProt { get; set; }
        public string digVal { get; set; }
        public int cStat { get; set; }
        public string xMotivo { get; set; }
    }
}

namespace NFe.Classes.Informacoes
{
    public class infNFe
    {
        public string versao { get; set; }
        public string Id { get; set; }
        public Identificacao.ide ide { get; set; }
        public Emitente.emit emit { get; set; }
        public Destinatario.dest dest { get; set; }
        public List<Detalhe.det> det { get; set; } = new List<Detalhe.det>();
        public Total.total total { get; set; }
        public Transporte.transp transp { get; set; }
        public List<Pagamento.pag> pag { get; set; }
    }
}

namespace NFe.Classes.Informacoes.Identificacao
{
    using Tipos;

    public class ide
    {
        public Estado cUF { get; set; }
        public string cNF { get; set; }
        public string natOp { get; set; }
        public ModeloDocumento mod { get; set; }
        public int serie { get; set; }
        public long nNF { get; set; }
        public DateTimeOffset dhEmi { get; set; }
        public TipoNFe tpNF { get; set; }
        public DestinoOperacao idDest { get; set; }
        public long cMunFG { get; set; }
        public TipoImpressao tpImp { get; set; }
        public TipoEmissao tpEmis { get; set; }
        public int cDV { get; internal set; }
        public TipoAmbiente tpAmb { get; set; }
        public FinalidadeNFe finNFe { get; set; }
        public ConsumidorFinal indFinal { get; set; }
        public PresencaComprador indPres { get; set; }
        public ProcessoEmissao procEmi { get; set; }
        public string verProc { get; set; }
        public DateTimeOffset? dhCont { get; set; }
        public string xJust { get; set; }
    }
}

namespace NFe.Classes.Informacoes.Identificacao.Tipos
{
    public enum TipoNFe { tnEntrada = 0, tnSaida = 1 }
    public enum DestinoOperacao { doInterna = 1, doInterestadual = 2, doExterior = 3 }
    public enum TipoImpressao { tiSemGeracao = 0, tiRetrato = 1, tiPaisagem = 2, tiSimplificado = 3, tiNFCe = 4, tiMsgEletronica = 5 }
    /// <summary>
    /// Has only normal issue and offline NFC-e contingency; the library's enum also lists the other
    /// contingency modes, such as SVC and EPEC.
    /// </summary>
    public enum TipoEmissao { teNormal = 1, teOffLine = 9 }
    /// <summary>
    /// Only normal issue exists here; the library also has complementary, adjustment and return
    /// purposes.
    /// </summary>
    public enum FinalidadeNFe { fnNormal = 1 }
    public enum ConsumidorFinal { cfNao = 0, cfConsumidorFinal = 1 }
    public enum PresencaComprador { pcPresencial = 1 }
    public enum ProcessoEmissao { peAplicativoContribuinte = 0 }
}

namespace NFe.Classes.Informacoes.Emitente
{
    public enum CRT { SimplesNacional = 1, SimplesNacionalExcessoSublimite = 2, RegimeNormal = 3 }

    public class emit
    {
        public string CNPJ { get; set; }
        public string xNome { get; set; }
        public string xFant { get; set; }
        public enderEmit enderEmit { get; set; }
        public string IE { get; set; }
        public CRT CRT { get; set; }
    }

    public class enderEmit
    {
        public string xLgr { get; set; }
        public string nro { get; set; }
        public string xBairro { get; set; }
        public long cMun { get; set; }
        public string xMun { get; set; }
        public string UF { get; set; }
        public string CEP { get; set; }
        public int cPais { get; set; }
        public string xPais { get; set; }
    }
}

namespace NFe.Classes.Informacoes.Destinatario
{
    using Servicos.Tipos;

    public enum indIEDest { ContribuinteICMS = 1, Isento = 2, NaoContribuinte = 9 }

    public class dest
    {
        /// <summary>
        /// The version argument is discarded here; the library's dest keeps it to decide how its
        /// fields are serialized.
        /// </summary>
        public dest(VersaoServico versao) { }
        public string CNPJ { get; set; }
        public string CPF { get; set; }
        public string xNome { get; set; }
        public enderDest enderDest { get; set; }
        public indIEDest indIEDest { get; set; }
    }

    public class enderDest
    {
        public string xLgr { get; set; }
        public string nro { get; set; }
        public string xBairro { get; set; }
        public long cMun { get; set; }
        public string xMun { get; set; }
        public string UF { get; set; }
        public string CEP { get; set; }
        public int cPais { get; set; }
        public string xPais { get; set; }
    }
}

namespace NFe.Classes.Informacoes.Detalhe
{
    public enum IndicadorTotal { ValorDoItemNaoCompoeTotalNF = 0, ValorDoItemCompoeTotalNF = 1 }

    public class det
    {
        public int nItem { get; set; }
        public prod prod { get; set; }
        public Tributacao.imposto imposto { get; set; }
    }

    public class prod
    {
        public string cProd { get; set; }
        public string cEAN { get; set; }
        public string xProd { get; set; }
        public string NCM { get; set; }
        public string CEST { get; set; }
        public int CFOP { get; set; }
        public string uCom { get; set; }
        public decimal qCom { get; set; }
        public decimal vUnCom { get; set; }
        public decimal vProd { get; set; }
        public string cEANTrib { get; set; }
        public string uTrib { get; set; }
        public decimal qTrib { get; set; }
        public decimal vUnTrib { get; set; }
        public decimal? vDesc { get; set; }
        public decimal? vOutro { get; set; }
        public IndicadorTotal indTot { get; set; }
    }
}

namespace NFe.Classes.Informacoes.Detalhe.Tributacao
{
    public class imposto
    {
        public decimal? vTotTrib { get; set; }
        public Estadual.ICMS ICMS { get; set; }
    }
}

namespace NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual
{
    using Tipos;

    public class ICMS
    {
        public ICMSBasico TipoICMS { get; set; }
    }

    public abstract class ICMSBasico
    {
    }

    public class ICMS00 : ICMSBasico
    {
        public OrigemMercadoria orig { get; set; }
        public Csticms CST { get; set; }
        public DeterminacaoBaseIcms modBC { get; set; }
        public decimal vBC { get; set; }
        public decimal pICMS { get; set; }
        public decimal vICMS { get; set; }
    }

    public class ICMS20 : ICMSBasico
    {
        public OrigemMercadoria orig { get; set; }
        public Csticms CST { get; set; }
        public DeterminacaoBaseIcms modBC { get; set; }
        public decimal pRedBC { get; set; }
        public decimal vBC { get; set; }
        public decimal pICMS { get; set; }
        public decimal vICMS { get; set; }
    }

    /// <summary>
    /// Only orig and CST; the library's ICMS40 also carries the relieved ICMS value and its reason.
    /// </summary>
    public class ICMS40 : ICMSBasico
    {
        public OrigemMercadoria orig { get; set; }
        public Csticms CST { get; set; }
    }

    /// <summary>
    /// Only orig and CST, so no base, rate or tax value can be written under CST 90; the library's
    /// ICMS90 has those fields.
    /// </summary>
    public class ICMS90 : ICMSBasico
    {
        public OrigemMercadoria orig { get; set; }
        public Csticms CST { get; set; }
    }

    public class ICMSSN102 : ICMSBasico
    {
        public OrigemMercadoria orig { get; set; }
        public Csosnicms CSOSN { get; set; }
    }

    public class ICMSSN500 : ICMSBasico
    {
        public OrigemMercadoria orig { get; set; }
        public Csosnicms CSOSN { get; set; }
    }

    /// <summary>
    /// Only orig and CSOSN; the library's ICMSSN900 also has the base, rate, tax and credit fields.
    /// </summary>
    public class ICMSSN900 : ICMSBasico
    {
        public OrigemMercadoria orig { get; set; }
        public Csosnicms CSOSN { get; set; }
    }
}

namespace NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.Tipos
{
    public enum Csosnicms { Csosn102 = 102, Csosn103 = 103, Csosn300 = 300, Csosn400 = 400, Csosn500 = 500, Csosn900 = 900 }
    public enum Csticms { Cst00 = 0, Cst20 = 20, Cst40 = 40, Cst41 = 41, Cst90 = 90 }
    public enum DeterminacaoBaseIcms { DbiMargemValorAgregado = 0, DbiPauta = 1, DbiPrecoTabelado = 2, DbiValorOperacao = 3 }
    public enum OrigemMercadoria { OmNacional = 0, OmEstrangeiraImportacaoDireta = 1, OmEstrangeiraAdquiridaBrasil = 2 }
}

namespace NFe.Classes.Informacoes.Total
{
    public class total
    {
        public ICMSTot ICMSTot { get; set; }
    }

    public class ICMSTot
    {
        public decimal vBC { get; set; }
        public decimal vICMS { get; set; }
        public decimal vICMSDeson { get; set; }
        public decimal? vFCPUFDest { get; set; }
        public decimal? vICMSUFDest { get; set; }
        public decimal? vICMSUFRemet { get; set; }
        public decimal vFCP { get; set; }
        public decimal vBCST { get; set; }
        public decimal vST { get; set; }
        public decimal vFCPST { get; set; }
        public decimal vFCPSTRet { get; set; }
        public decimal vProd { get; set; }
        public decimal vFrete { get; set; }
        public decimal vSeg { get; set; }
        public decimal vDesc { get; set; }
        public decimal vII { get; set; }
        public decimal vIPI { get; set; }
        public decimal vIPIDevol { get; set; }
        public decimal vPIS { get; set; }
        public decimal vCOFINS { get; set; }
        public decimal vOutro { get; set; }
        public decimal vNF { get; set; }
        public decimal? vTotTrib { get; set; }
    }
}

namespace NFe.Classes.Informacoes.Transporte
{
    public enum ModalidadeFrete { mfContaEmitente = 0, mfContaDestinatario = 1, mfSemFrete = 9 }

    /// <summary>
    /// Only modFrete; the library's transp also has groups for the carrier, vehicles and volumes.
    /// </summary>
    public class transp
    {
        public ModalidadeFrete modFrete { get; set; }
    }
}

namespace NFe.Classes.Informacoes.Pagamento
{
    public enum FormaPagamento { fpDinheiro = 1, fpCheque = 2, fpCartaoCredito = 3, fpCartaoDebito = 4, fpCreditoLoja = 5, fpOutro = 99 }
    public enum TipoIntegracaoPagamento { TipIntegradoAutomacao = 1, TipNaoIntegrado = 2 }

    public class pag
    {
        public List<detPag> detPag { get; set; }
    }

    public class detPag
    {
        public FormaPagamento tPag { get; set; }
        public decimal vPag { get; set; }
        public card card { get; set; }
    }

    public class card
    {
        public TipoIntegracaoPagamento tpIntegra { get; set; }
        public string cAut { get; set; }
    }
}

namespace NFe.Classes.Servicos.Tipos
{
    public enum VersaoServico { Versao400 = 400 }
    public enum IndicadorSincronizacao { Assincrono = 0, Sincrono = 1 }
}

namespace NFe.Classes.Servicos.Autorizacao
{
    using Protocolo;

    /// <summary>
    /// Lacks the infRec receipt that the library's retEnviNFe has for asynchronous replies, so only
    /// the protNFe of a synchronous reply is kept.
    /// </summary>
    public class retEnviNFe
    {
        public string versao { get; set; }
        public TipoAmbiente tpAmb { get; set; }
        public string verAplic { get; set; }
        public int cStat { get; set; }
        public string xMotivo { get; set; }
        public Estado cUF { get; set; }
        public DateTimeOffset dhRecbto { get; set; }
        public protNFe protNFe { get; set; }
    }
}
