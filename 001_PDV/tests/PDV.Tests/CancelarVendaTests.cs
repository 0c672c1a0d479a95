/*
 * Drives frmPrincipal through reflection on its private fields and methods, against a movement
 * opened by the test. The first test sells a product inserted by the test, which starts a sale. It
 * then cancels that sale with every dialog answered OK and checks two things: a new screen carries
 * no sale, and the row is CANCELADO. The second test makes the NFC-e emitter refuse IniciarVenda
 * and checks that no venda row is left for the movement.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using Dapper;
using PDV.Modelos;
using Xunit;

namespace PDV.Tests
{
    // A sale cancelled on the sale screen (F3, confirmed; the gerente holds op_cancelarVenda), or one whose
    // emitter could not start it, is not reloaded when the screen opens again.
    public class CancelarVendaTests : IClassFixture<BancoPdv>
    {
        [Fact]
        public void VendaCanceladaNaoVoltaAoAbrirATela()
        {
            // A random eight-digit barcode makes a clash with products left by earlier runs on the
            // shared schema unlikely.
            string codigo = new Random().Next(10000000, 99999999).ToString();
            using (var cn = Conexao.Inicializar(AppInfo.Local))
            {
                cn.Connection.Execute("INSERT INTO produto (CodigoBarra, Descricao, ValorVenda, Unidade) VALUES (@codigo, 'TESTE CANCELAR', 3, 'UN')", new { codigo });
                cn.Connection.Execute("INSERT INTO ecf_movimento (Operador, DataAbertura, HoraAbertura, Status) VALUES (2, CURDATE(), '08:00', 'A')");
                // LAST_INSERT_ID on the same connection returns the ID of the movement just
                // inserted, which the screen then sells into.
                AppInfo.MovimentoID = cn.Connection.ExecuteScalar<int>("SELECT LAST_INSERT_ID()");
            }
            AppInfo.Usuario = new Usuario { ID = 2, Nome = "Gerente" };
            AppInfo.Configuracao = Configuracao.GetConfiguracao();
            AppInfo.Terminal = Terminal.CarregarTerminais()[0];
            AppInfo.Emissor = new Emissor.EmissorPadrao();
            var campoVenda = typeof(frmPrincipal).GetField("venda", BindingFlags.NonPublic | BindingFlags.Instance);

            int vendaID;
            using (var tela = new frmPrincipal())
            using (Dialogos.Responder())
            {
                var entrada = (TextBox)typeof(frmPrincipal).GetField("txtPROPR", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(tela);
                entrada.Text = codigo;
                // The Enter handler is invoked directly with the code in the field, as a scan
                // would be. This makes the screen start the sale and sell the item.
                typeof(frmPrincipal).GetMethod("TxtProdutoQuantidade_KeyDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tela, new object[] { entrada, new KeyEventArgs(Keys.Enter) });
                // The private venda field must be set by now, or the cast and .ID throw.
                vendaID = ((Venda)campoVenda.GetValue(tela)).ID;
                Dialogos.Executar(tela, "CancelarVenda");
            }

            // The field is read right after construction, so a sale reloaded by the new screen
            // would show up here.
            using (var tela = new frmPrincipal())
                Assert.Null(campoVenda.GetValue(tela));
            using (var cn = Conexao.Inicializar(AppInfo.Local))
                Assert.Equal("CANCELADO", cn.Connection.ExecuteScalar<string>("SELECT Status FROM venda WHERE ID = @vendaID", new { vendaID }));
        }

        [Fact]
        public void VendaQueOEmissorNaoIniciaNaoFicaAberta()
        {
            using (var cn = Conexao.Inicializar(AppInfo.Local))
            {
                cn.Connection.Execute("INSERT INTO ecf_movimento (Operador, DataAbertura, HoraAbertura, Status) VALUES (2, CURDATE(), '08:00', 'A')");
                AppInfo.MovimentoID = cn.Connection.ExecuteScalar<int>("SELECT LAST_INSERT_ID()");
            }
            AppInfo.Usuario = new Usuario { ID = 2, Nome = "Gerente" };
            AppInfo.Configuracao = Configuracao.GetConfiguracao();
            // A terminal with no NFC-e series: the NFC-e emitter refuses to start the sale.
            AppInfo.Terminal = Terminal.CarregarTerminais()[0];
            // Only the in-memory terminal is changed, and later tests load their terminal again.
            AppInfo.Terminal.NFCeSerie = 0;
            AppInfo.Emissor = new Emissor.EmissorNFe();
            using (var tela = new frmPrincipal())
                Assert.Throws<TargetInvocationException>(() => typeof(frmPrincipal).GetMethod("IniciarVenda", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tela, null));
            using (var cn = Conexao.Inicializar(AppInfo.Local))
                Assert.Equal(0, cn.Connection.ExecuteScalar<int>("SELECT COUNT(*) FROM venda WHERE MovimentoID = @MovimentoID", new { AppInfo.MovimentoID }));
        }
    }
}
