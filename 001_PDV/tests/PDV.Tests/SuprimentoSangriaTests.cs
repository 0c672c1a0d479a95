/*
 * Opens a movement with 100 in the till, saves a zero supply, a supply and a withdrawal through
 * frmSuprimentoSangria, and checks the movement totals, the cash balance and the rows written to
 * tb_suprimento.
 */
using System.Globalization;
using System.Linq;
using System.Threading;
using Dapper;
using PDV.Modelos;
using Xunit;

namespace PDV.Tests
{
    // Suprimento and Sangria typed in frmSuprimentoSangria add to the open movement with their
    // note, and the cash line of the closing counts them; a zero value is refused.
    public class SuprimentoSangriaTests : IClassFixture<BancoPdv>
    {
        [Fact]
        public void SuprimentoESangriaEntramNoMovimento()
        {
            // The values below use a decimal comma, so the culture is set to pt-BR first.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("pt-BR");
            using (var cn = Conexao.Inicializar(AppInfo.Local))
            {
                cn.Connection.Execute("INSERT INTO ecf_movimento (Operador, DataAbertura, HoraAbertura, ValorAbertura, Status) VALUES (1, CURDATE(), '08:00', 100, 'A')");
                AppInfo.MovimentoID = cn.Connection.ExecuteScalar<int>("SELECT LAST_INSERT_ID()");
            }
            AppInfo.Usuario = new Usuario { ID = 1, NomeUsuario = "caixa" };
            AppInfo.Configuracao = Configuracao.GetConfiguracao();

            foreach (var (tipo, valor, nota) in new[] { ("Suprimento", "0", "ZERO"), ("Suprimento", "50,00", "TROCO"), ("Sangria", "20,00", "RETIRADA") })
                using (var tela = new frmSuprimentoSangria(tipo))
                using (Dialogos.Responder())
                    Dialogos.Executar(tela, "SalvarValores", ("txtValor", valor), ("txtObservacao", nota));

            var movimento = Movimento.CarregarMovimentoPorID(AppInfo.MovimentoID);
            // The zero supply adds nothing, so only the 50 and the 20 are totalled.
            Assert.Equal((50m, 20m), (movimento.TotalSuprimento, movimento.TotalSangria));
            // 130 is the opening 100, plus the 50 supplied, minus the 20 withdrawn, since this
            // movement has no sales.
            Assert.Equal(130m, movimento.CarregarTitulos().Single(t => t.TituloID == 1).Saldo);
            // Ordered by su_id, the rows come back in the order they were saved, and there is none
            // for the zero entry.
            using (var cn = Conexao.Inicializar(AppInfo.Local))
                Assert.Equal(new[] { "Suprimento TROCO", "Sangria RETIRADA" },
                    cn.Connection.Query<string>("SELECT CONCAT(su_tipo, ' ', su_obs) FROM tb_suprimento WHERE su_movimento_id = @MovimentoID ORDER BY su_id", new { AppInfo.MovimentoID }));
        }
    }
}
