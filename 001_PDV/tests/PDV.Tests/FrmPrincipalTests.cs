/*
 * Inserts a product and opens a movement, then types into frmPrincipal's private field and invokes
 * its Enter handler through reflection, first with an unknown code and then with a quantity times
 * the real code. It then reads the database: the movement must have exactly one sale, holding one
 * item with sequence 1 and quantity 4, and a net value of 4 × 2.50 = 10.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using Dapper;
using PDV.Modelos;
using Xunit;

namespace PDV.Tests
{
    // On the sale screen a code and Enter sell the product: vendaitem row, sale totals, grid line.
    public class FrmPrincipalTests : IClassFixture<BancoPdv>
    {
        [Fact]
        public void CodigoEEnterVendemOProdutoEGravamOItem()
        {
            // A random eight-digit barcode makes a clash with products from earlier runs unlikely.
            // The "0" prefix then turns it into a code that is not registered.
            string codigo = new Random().Next(10000000, 99999999).ToString();
            int movimentoID;
            using (var cn = Conexao.Inicializar(AppInfo.Local))
            {
                cn.Connection.Execute("INSERT INTO produto (CodigoBarra, Descricao, ValorVenda, Unidade) VALUES (@codigo, 'TESTE VENDA', 2.50, 'UN')", new { codigo });
                cn.Connection.Execute("INSERT INTO ecf_movimento (Operador, DataAbertura, HoraAbertura, Status) VALUES (1, CURDATE(), '08:00', 'A')");
                movimentoID = cn.Connection.ExecuteScalar<int>("SELECT LAST_INSERT_ID()");
            }
            AppInfo.Usuario = new Usuario { ID = 1, Nome = "Operador" };
            AppInfo.MovimentoID = movimentoID;
            AppInfo.Configuracao = Configuracao.GetConfiguracao();
            AppInfo.Terminal = Terminal.CarregarTerminais()[0];
            AppInfo.Emissor = new Emissor.EmissorPadrao();

            using (var tela = new frmPrincipal())
            {
                var entrada = (TextBox)typeof(frmPrincipal).GetField("txtPROPR", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(tela);
                var enter = typeof(frmPrincipal).GetMethod("TxtProdutoQuantidade_KeyDown", BindingFlags.NonPublic | BindingFlags.Instance);
                // An unknown code first: the field is left ready, so the next scan is read alone.
                foreach (var texto in new[] { "0" + codigo, "4*" + codigo })
                {
                    // AppendText adds to whatever the field still holds. The second entry is read
                    // as "4*" plus the code only if the unknown code left the field empty.
                    entrada.AppendText(texto);
                    enter.Invoke(tela, new object[] { entrada, new KeyEventArgs(Keys.Enter) });
                }
            }

            using (var cn = Conexao.Inicializar(AppInfo.Local))
            {
                // QuerySingle throws unless the movement has exactly one sale.
                var venda = cn.Connection.QuerySingle<(int ID, decimal ValorLiquido)>("SELECT ID, ValorLiquido FROM venda WHERE MovimentoID = @movimentoID", new { movimentoID });
                var item = cn.Connection.QuerySingle<(int Sequencia, decimal Quantidade)>("SELECT Sequencia, Quantidade FROM vendaitem WHERE VendaID = @ID", new { venda.ID });
                // The unknown code took no sequence, so the sold product is item 1. The "4*"
                // prefix gives its quantity of 4.
                Assert.Equal((1, 4m), item);
                Assert.Equal(10m, venda.ValorLiquido);
            }
        }
    }
}
