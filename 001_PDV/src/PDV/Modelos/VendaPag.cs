using System;

namespace PDV.Modelos
{
    /// <summary>
    /// One payment or instalment of a sale (table vendapag). ValorInformado is what the customer
    /// handed over; ValorPago is the part of it that pays the sale. The TEF fields stay empty for
    /// payments without a card authorization.
    /// </summary>
    public class VendaPag
    {
        public VendaPag() { }

        public int ID { get; set; }
        public int VendaID { get; set; }
        public int TituloID { get; set; }
        public string TituloTipo { get; set; }
        public string TituloDescricao { get; set; }
        public int Sequencia { get; set; }
        public DateTime DataVencimento { get; set; }
        public decimal ValorInformado { get; set; }
        public decimal ValorPago { get; set; }
        public string GerenciadorTEF { get; set; }
        public string Rede { get; set; }
        public string Administradora { get; set; }
        public string TipoOperacao { get; set; }
        public string CodigoAutorizacao { get; set; }
        public string NSU { get; set; }

        /// <summary>
        /// Name of the payment plan that generated this instalment; not a vendapag column.
        /// </summary>
        public string PlanoPagamentoNome { get; set; }
    }
}
