/*
 * Holds one sale's fiscal document data in plain settable properties: identification such as
 * number, series, model and access key, the protocol, XML and statuses, the billing date, and the
 * PIS, COFINS and ICMS bases and values. It has no logic of its own.
 */
using System;

namespace PDV.Modelos.Fiscal
{
    /// <summary>
    /// Dados utilizados para a nota fiscal.
    /// </summary>
    public class DadosNotaFiscal
    {
        #region Propriedades

        public int VendaId { get; set; }
        public string Emissor { get; set; }
        public long Numero { get; set; }
        public int Serie { get; set; }
        public string Modelo { get; set; }
        public string Protocolo { get; set; }
        /// <summary>
        /// ProtocoloDh is kept as a string, unlike DataFaturamento, so no date parsing happens in
        /// this class.
        /// </summary>
        public string ProtocoloDh { get; set; }
        public string ChaveAcesso { get; set; }
        public string Retorno { get; set; }
        public string XML { get; set; }
        public string StatusFiscal { get; set; }
        public string StatusVenda { get; set; }
        public string Cnf { get; set; }
        public DateTime DataFaturamento { get; set; }
        public string EnderecoConsulta { get; set; }
        public decimal BasePis { get; set; }

        public decimal BaseCofins { get; set; }
        public decimal BaseIcms { get; set; }
        public decimal ValorIcms { get; set; }
        public decimal ValorPis { get; set; }
        public decimal ValorCofins { get; set; }

        #endregion Propriedades
    }
}
