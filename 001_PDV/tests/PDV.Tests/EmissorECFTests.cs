/*
 * Runs an ECF coupon end to end. The equipment is set up through frmInicializacao, and two items
 * are sold and then one is cancelled. A payment in cash is then made and the coupon is closed.
 * Along the way it checks that an item without an ECF rate and a CREDIARIO payment are both
 * refused.
 */
using System;
using PDV.Emissor;
using PDV.Modelos;
using Xunit;

namespace PDV.Tests
{
    // A coupon on the fiscal printer stand-in, from the equipment check to its closing (Xvfb).
    public class EmissorECFTests : IClassFixture<BancoPdv>
    {
        [Fact]
        public void CupomAbertoVendidoPagoEFechado()
        {
            AppInfo.Configuracao = Configuracao.GetConfiguracao();
            // The printer model and port are set only on the in-memory configuration and are not
            // saved.
            AppInfo.Configuracao.ImpressoraModelo = "Bematech";
            AppInfo.Configuracao.ImpressoraPorta = "/dev/ttyS0";
            var emissor = new EmissorECF();
            using (var form = new frmInicializacao(emissor))
                emissor.InicializarEquipamento(form);

            emissor.IniciarVenda(new Venda());
            // 2 × 5 = 10 here, and the next item adds 1 × 4, making 14 before the cancellation.
            emissor.VenderItem(new VendaItem { Codigo = "7891234567895", Descricao = "REFRIGERANTE", AliquotaECF = "FF", Quantidade = 2, ValorUnitario = 5, Unidade = "UN" });
            emissor.VenderItem(new VendaItem { Codigo = "7891234567802", Descricao = "BISCOITO", AliquotaECF = "FF", Quantidade = 1, ValorUnitario = 4, Unidade = "UN" });
            // Assert.Throws needs exactly Exception, not a subtype, for an item with no
            // AliquotaECF.
            Assert.Throws<Exception>(() => emissor.VenderItem(new VendaItem { Codigo = "1", Descricao = "SEM ALIQUOTA", Quantidade = 1, ValorUnitario = 1 }));
            // As frmCancelamentoItem does: by the item's sequence; the 10.00 paid below then closes the coupon.
            emissor.CancelarItem(new VendaItem { Sequencia = 2 });
            // The refused CREDIARIO payment must leave the coupon open for the cash payment.
            Assert.Throws<Exception>(() => emissor.EfetuarPagamento(new VendaPag { TituloTipo = "CREDIARIO", ValorPago = 10 }));
            emissor.EfetuarPagamento(new VendaPag { TituloTipo = "DINHEIRO", ValorPago = 10 });
            Assert.True(emissor.FinalizarVenda());
        }
    }
}
