/*
 * Holds one title's movement within a movement record: its entry, exit and balance values, the
 * conferred value and difference, and the title's description and type.
 */
namespace PDV.Modelos
{
    public class MovimentoTitulo
    {
        public MovimentoTitulo() { }
        public int ID { get; set; }
        public int TituloID { get; set; }
        public int MovimentoID { get; set; }
        public decimal ValorEntrada { get; set; }
        public decimal ValorSaida { get; set; }
        public decimal Saldo { get; set; }
        public decimal ValorConferencia { get; set; }
        public decimal ValorDiferenca { get; set; }
        public string DescricaoTitulo { get; set; }
        public string TipoTitulo { get; set; }
    }
}
