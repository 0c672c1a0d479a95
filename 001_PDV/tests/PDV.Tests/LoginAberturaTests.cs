/*
 * Logs in through frmLogin and opens the cash register through frmAberturaCaixa. Their private
 * fields are filled and their private methods invoked by name. The first login uses a wrong
 * password and must leave AppInfo.Usuario null. The second must close with OK as user "caixa". The
 * opening of 150,00 must then appear as an open movement of that user.
 */
using System.Reflection;
using System.Windows.Forms;
using Dapper;
using Xunit;

namespace PDV.Tests
{
    // frmLogin accepts an operator of usuarios only with the right password; frmAberturaCaixa opens his movement.
    public class LoginAberturaTests : IClassFixture<BancoPdv>
    {
        /// <summary>
        /// Sets the Text of each named private control and then invokes the named parameterless
        /// private method. A wrong field or method name makes a lookup return null, and the call
        /// then throws.
        /// </summary>
        static void Executar(Form tela, string metodo, params (string Campo, string Texto)[] campos)
        {
            foreach (var c in campos)
                ((Control)tela.GetType().GetField(c.Campo, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(tela)).Text = c.Texto;
            tela.GetType().GetMethod(metodo, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tela, null);
        }

        [Fact]
        public void LoginComSenhaCertaEAberturaDoCaixa()
        {
            // Program.Main runs the screens in pt-BR, where amounts are typed as 150,00.
            System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("pt-BR");
            // Clearing the user first means the null check below passes only if the wrong password
            // set nobody.
            AppInfo.Usuario = null;
            using (var login = new frmLogin())
            {
                // With the wrong password, Entrar must leave AppInfo.Usuario unset.
                Executar(login, "Entrar", ("txtUsuario", "caixa"), ("txtSenha", "999"));
                Assert.Null(AppInfo.Usuario);
                Executar(login, "Entrar", ("txtUsuario", "caixa"), ("txtSenha", "123"));
                Assert.Equal(DialogResult.OK, login.DialogResult);
                Assert.Equal("caixa", AppInfo.Usuario.NomeUsuario);
            }

            using (var abertura = new frmAberturaCaixa())
                Executar(abertura, "AbrirCaixa", ("txtValorAbertura", "150,00"));

            // "150,00" is parsed under pt-BR, where the comma is the decimal separator, and gives
            // 150. The row must also belong to the logged-in user and have status 'A'.
            using (var cn = Conexao.Inicializar(AppInfo.Local))
                Assert.Equal(150m, cn.Connection.ExecuteScalar<decimal>("SELECT ValorAbertura FROM ecf_movimento WHERE ID = @MovimentoID AND Operador = @ID AND Status = 'A'",
                    new { AppInfo.MovimentoID, AppInfo.Usuario.ID }));
        }
    }
}
