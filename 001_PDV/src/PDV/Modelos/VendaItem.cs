namespace PDV.Modelos
{
    /// <summary>
    /// One line of a sale (table vendaitem). ValorDesconto is the item's own discount; DescontoVenda and
    /// AcrescimoVenda are its share of the sale-level discount and surcharge.
    /// </summary>
    public class VendaItem
    {
        public VendaItem() { }

        public int ID { get; set; }
        public int VendaID { get; set; }
        public int ProdutoID { get; set; }
        public int Sequencia { get; set; }
        public string Codigo { get; set; }
        public string Descricao { get; set; }
        public string Unidade { get; set; }
        public decimal Quantidade { get; set; }
        public decimal ValorUnitario { get; set; }
        public decimal ValorBruto { get; set; }
        public decimal ValorDesconto { get; set; }
        public decimal DescontoVenda { get; set; }
        public decimal AcrescimoVenda { get; set; }
        public decimal ValorLiquido { get; set; }
        public bool Cancelado { get; set; }
        public decimal BaseICMS { get; set; }
        public decimal AliquotaICMS { get; set; }
        public decimal ValorICMS { get; set; }
        public decimal BasePIS { get; set; }
        public decimal AliquotaPIS { get; set; }
        public decimal ValorPIS { get; set; }
        public decimal BaseCOFINS { get; set; }
        public decimal AliquotaCOFINS { get; set; }
        public decimal ValorCOFINS { get; set; }
        public string CST { get; set; }
        public string CFOP { get; set; }
        public string NCM { get; set; }
        public string CEST { get; set; }
        public decimal TribImportado { get; set; }
        public decimal TribFederal { get; set; }
        public decimal TribEstadual { get; set; }
        public decimal TribMunicipal { get; set; }
        public decimal TotalTributos { get; set; }

        /// <summary>
        /// Fiscal-printer tax code of the product; it is not a vendaitem column, so it is only set
        /// on an item built from its product.
        /// </summary>
        public string AliquotaECF { get; set; }

        /// <summary>
        /// The item's own discount plus its share of the sale discount.
        /// </summary>
        public decimal TotalDesconto => ValorDesconto + DescontoVenda;

        /// <summary>
        /// The item's share of the sale surcharge.
        /// </summary>
        public decimal TotalAcrescimo => AcrescimoVenda;
    }
}
