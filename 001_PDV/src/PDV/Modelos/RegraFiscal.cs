/*
 * Holds a fiscal rule record and builds one from a CST code, deciding which ICMS values get
 * generated.
 */
namespace PDV.Modelos
{
    public class RegraFiscal
    {
        public int ID { get; set; }
        public string Tipo { get; set; }
        public string Descricao { get; set; }
        public string CST { get; set; }
        public string TipoCalculo { get; set; }
        public bool GerarBaseICMS { get; set; }
        public bool GerarValorICMS { get; set; }
        public bool GerarPartilhaICMS { get; set; }

        /// <summary>
        /// Only the ICMS rule type is handled, and the comparison is exact and case-sensitive. For
        /// example, ("ICMS", "20") yields base and value true, while ("ICMS", "40") yields all
        /// flags false.
        /// </summary>
        public static RegraFiscal CarregarRegraPorCST(string TipoRegra, string CST)
        {
            if (TipoRegra == "ICMS")
            {
                if (CST == "00" || CST == "20")
                {
                    // GerarPartilhaICMS stays at its bool default of false.
                    return new RegraFiscal()
                    {
                        GerarBaseICMS = true,
                        GerarValorICMS = true
                    };
                }
                else
                {
                    return new RegraFiscal()
                    {
                        GerarBaseICMS = false,
                        GerarPartilhaICMS = false,
                        GerarValorICMS = false
                    };
                }
            }
            // Any other TipoRegra, null included, returns null, so callers must check for it.
            return null;
        }
    }
}
