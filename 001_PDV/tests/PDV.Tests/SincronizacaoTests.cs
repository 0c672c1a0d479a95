using System.Net;
using Dapper;
using Hangfire;
using Hangfire.MySql;
using Microsoft.Owin.Hosting;
using PDV.Modelos;
using Xunit;

namespace PDV.Tests
{
    // The jobs' dashboard of Program.Main (Hangfire on the hangfire database, Startup at /painel), and the
    // start-up pulls, which must never stop the start.
    public class SincronizacaoTests : IClassFixture<BancoPdv>
    {
        [Fact]
        public void PainelDosJobsResponde()
        {
            GlobalConfiguration.Configuration.UseStorage(new MySqlStorage("Server=127.0.0.1;Database=hangfire;Uid=<usuario>;Pwd=<senha>;Allow User Variables=True",
                new MySqlStorageOptions { TablesPrefix = "Hangfire" }));
            using (WebApp.Start<Startup>("http://localhost:16009"))
            using (var http = new WebClient())
                Assert.Contains("Hangfire Dashboard", http.DownloadString("http://localhost:16009/painel"));
        }

        [Fact]
        public void PuxadasDaPartidaNaoInterrompemOInicio()
        {
            AppInfo.Local = AppInfo.Servidor = "127.0.0.1";
            // Each pull of the users goes on from the highest ID the last one copied.
            using (var cn = Conexao.Inicializar(""))
                cn.Connection.Execute("DELETE FROM usuario; DELETE FROM sincronizacao WHERE Tabela = 'usuario'; INSERT INTO usuario (ID) VALUES (5)");
            Sincronizacao.SincronizarUsuarios(false);
            Assert.Equal(5, Sincronizacao.CarregarSincronizacao("usuario").Sequencia);
            using (var cn = Conexao.Inicializar(""))
                cn.Connection.Execute("INSERT INTO usuario (ID) VALUES (7)");
            Sincronizacao.SincronizarUsuarios(false);
            Assert.Equal(7, Sincronizacao.CarregarSincronizacao("usuario").Sequencia);
            // The configuration pull keeps the ID of the row it copied, so a later start does not copy it again.
            long primeira;
            using (var cn = Conexao.Inicializar(""))
                primeira = cn.Connection.ExecuteScalar<long>("DELETE FROM sincronizacao WHERE Tabela = 'conf_ecf'; INSERT INTO conf_ecf (SiglaUF) VALUES ('SP'); SELECT MIN(ID) FROM conf_ecf");
            Sincronizacao.SincronizarConfiguracao(false);
            Assert.Equal(primeira, Sincronizacao.CarregarSincronizacao("conf_ecf").Sequencia);
            Sincronizacao.SincronizarProdutos(false);
            Sincronizacao.SincronizarClientes(false);
        }
    }
}
