using PDV.Modelos;
using Xunit;

namespace PDV.Tests
{
    // The schema embedded in the PDV and its DbUp scripts give the start what it reads (MariaDB from .ci/run).
    public class BancoDeDadosTests : IClassFixture<BancoPdv>
    {
        [Fact]
        public void DadosIniciaisDaoConfiguracaoTerminalTitulosECertificado()
        {
            AppInfo.Local = "127.0.0.1";
            var configuracao = Configuracao.GetConfiguracao();
            Assert.Equal("11222333000181", configuracao.CNPJ);
            Assert.NotEqual("", Util.RetornarNumeroSerieCertificado(configuracao.NFCeCertificado));
            Assert.Equal("NFE", Terminal.CarregarTerminal("1").ModoTrabalhoFiscal);
            Assert.Contains(Titulo.CarregarTitulosTEF(), t => t.GerenciadorTEF == "TEFDial");
        }
    }
}
