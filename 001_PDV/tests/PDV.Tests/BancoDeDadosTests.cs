using System.IO;
using DbUp;
using PDV;
using PDV.Modelos;
using Xunit;

namespace PDV.Tests
{
    // CS-01: the schema embedded in the PDV and its DbUp scripts give the start what it reads (MariaDB from .ci/run).
    public class BancoDeDadosTests
    {
        [Fact]
        public void EstruturaEScriptsDaoConfiguracaoTerminalTitulosECertificado()
        {
            AppInfo.Local = "127.0.0.1";
            Util.CriarEstruturaDB(AppInfo.Local);
            var resultado = DeployChanges.To.MySqlDatabase(Util.GetConnectionString(AppInfo.Local, "instvendas"))
                .WithScriptsEmbeddedInAssembly(typeof(Util).Assembly, f => Path.GetExtension(f) == ".sql" && !f.Contains("Init.sql"))
                .Build().PerformUpgrade();
            Assert.True(resultado.Successful, resultado.Error?.Message);

            var configuracao = Configuracao.GetConfiguracao();
            Assert.Equal("11222333000181", configuracao.CNPJ);
            Assert.NotEqual("", Util.RetornarNumeroSerieCertificado(configuracao.NFCeCertificado));
            Assert.Equal("NFE", Terminal.CarregarTerminal("1").ModoTrabalhoFiscal);
            Assert.Contains(Titulo.CarregarTitulosTEF(), t => t.GerenciadorTEF == "TEFDial");
        }
    }
}
