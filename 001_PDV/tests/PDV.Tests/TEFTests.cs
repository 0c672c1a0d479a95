using PDV.GerenciadorTEF;
using PDV.Modelos;
using Xunit;

namespace PDV.Tests
{
    // CS-07: a card payment approved by the TEF stand-in stays pending until the sale is finished.
    public class TEFTests
    {
        [Fact]
        public void CartaoAprovadoFicaPendenteAteConfirmar()
        {
            TEF.InicializarGP("TEFDial");
            TEF.Venda = new Venda { ValorLiquido = 30m };

            var autorizacao = TEF.CRT(20m);

            Assert.True(autorizacao.Autorizado);
            Assert.False(string.IsNullOrEmpty(autorizacao.NSU));
            Assert.True(TEF.AutorizacoesPendentes);
            TEF.ConfirmarTransacoes();
            Assert.False(TEF.AutorizacoesPendentes);
        }
    }
}
