/*
 * Implements IEmissor without driving any device, so every operation except FinalizarVenda simply
 * returns true. IniciarVenda keeps the sale in a field. FinalizarVenda then writes the sale's
 * closing time to the local database and opens a report of that sale, its items, its payments and
 * the current configuration, terminal and user. IniciarVenda must therefore run before
 * FinalizarVenda, or reading venda.ID throws a NullReferenceException.
 */
using System.Windows.Forms;

namespace PDV.Emissor
{
    public class EmissorPadrao : Interfaces.IEmissor
    {
        /// <summary>
        /// Set by IniciarVenda and read by FinalizarVenda and ImprimirCupom; it keeps the last sale
        /// until the next IniciarVenda replaces it.
        /// </summary>
        private Modelos.Venda venda;

        public EmissorPadrao()
        {

        }

        /// <summary>
        /// Change on card payments is never allowed, so the maximum card change is zero.
        /// </summary>
        public bool PermitirTrocoCartao => false;

        public decimal ValorMaximoTrocoCartao => 0;

        public bool CancelarItem(Modelos.VendaItem item)
        {
            return true;
        }

        public bool CancelarUltimaVenda()
        {
            return true;
        }

        public bool CancelarVenda()
        {
            return true;
        }

        public bool EfetuarPagamento(decimal valorPagamento, string codigoFormaPagamento = "")
        {
            return true;
        }

        public bool EfetuarPagamento(Modelos.VendaPag vendaPag)
        {
            return true;
        }

        public bool FinalizarVenda(string numeroDAV = "", string numeroPV = "")
        {
            using (var conexao = Conexao.Inicializar(AppInfo.Local))
            {
                using (var com = conexao.Connection.CreateCommand())
                {
                    // Sets FECHAMENTO from the database server's clock, not the terminal's, and
                    // only for the row whose ID matches the stored sale.
                    com.CommandText = @"UPDATE tb_vd_mestre SET FECHAMENTO = CURTIME() WHERE ID = @ID;";
                    com.Parameters.AddWithValue("@ID", venda.ID);
                    com.ExecuteNonQuery();
                }
            }

            // The update has already run by the time the report is built.
            ImprimirCupom();
            // Returns true whatever happens; a failure in the update or the report surfaces only
            // as an exception.
            return true;
        }

        private void ImprimirCupom()
        {
            FastReport.Report relatorio = new FastReport.Report();
            // The template is read from the Emissao folder under the application's startup
            // directory.
            relatorio.Load(System.IO.Path.Combine(Application.StartupPath, "Emissao", "CupomVendaAberto.frx"));

            // Each single object is wrapped in a one-element array so it becomes a one-row data
            // source, and the names given must match the data sources in the template.
            relatorio.RegisterData(new[] { venda }, "vendas");
            relatorio.RegisterData(venda.CarregarListaItens(), "itens");
            relatorio.RegisterData(venda.CarregarListaPagamentos(), "pagamentos");

            relatorio.RegisterData(new[] { AppInfo.Configuracao }, "Configuracao");
            relatorio.RegisterData(new[] { AppInfo.Terminal }, "Terminal");
            relatorio.RegisterData(new[] { AppInfo.Usuario }, "Usuario");
            relatorio.Show();
        }

        public bool ImprimirVendaPrazo()
        {
            return true;
        }

        public bool InicializarEquipamento(Interfaces.IFormInicializacao formInicializacao)
        {
            return true;
        }

        /// <summary>
        /// The client is ignored and only the sale is kept.
        /// </summary>
        public bool IniciarVenda(Modelos.Venda venda, Modelos.Cliente cliente = null)
        {
            this.venda = venda;
            return true;
        }

        public bool Subtotalizar(decimal desconto = 0, decimal acrescimo = 0)
        {
            return true;
        }

        public bool VenderItem(Modelos.VendaItem item)
        {
            return true;
        }
    }
}
