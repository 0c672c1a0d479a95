using System.Linq;
using System.Windows.Forms;
using PDV.GerenciadorTEF;
using PDV.Modelos;
using Xunit;

namespace PDV.Tests
{
    // A card payment approved by the TEF stand-in stays pending until the sale is finished.
    public class TEFTests
    {
        [Fact]
        public void CartaoAprovadoFicaPendenteAteConfirmar()
        {
            TEF.InicializarGP("TEFDial");
            foreach (var total in new[] { 30m, 80m })
            {
                // As frmPagamento: a sale is attached when none is, the card charged; confirmed once the sale is finished.
                if (TEF.Venda == null)
                    TEF.Venda = new Venda { ValorLiquido = total };
                var autorizacao = TEF.CRT(total - 10m);

                Assert.True(autorizacao.Autorizado);
                Assert.False(string.IsNullOrEmpty(autorizacao.NSU));
                Assert.True(TEF.AutorizacoesPendentes);
                TEF.ConfirmarTransacoes();
                Assert.False(TEF.AutorizacoesPendentes);
            }
        }

        [Fact]
        public void CartaoRecusadoMostraAMensagemENaoFicaPendente()
        {
            TEF.InicializarGP("TEFDial");
            TEF.InicializarGP("TEFDial");
            TEF.Venda = new Venda { ValorLiquido = 30m };
            int mensagens = 0;
            using (var fechar = new Timer { Interval = 300 })
            {
                // The operator closes the administrator's message (a modal frmMensagem).
                fechar.Tick += (s, e) => Application.OpenForms.OfType<frmMensagem>().ToList().ForEach(f => { mensagens++; f.DialogResult = DialogResult.OK; });
                fechar.Start();
                Assert.False(TEF.CRT(50m).Autorizado);
            }
            Assert.Equal(1, mensagens);
            Assert.False(TEF.AutorizacoesPendentes);
        }
    }
}
