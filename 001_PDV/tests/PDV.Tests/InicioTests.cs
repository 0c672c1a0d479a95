using System;
using PDV.Modelos;
using Xunit;

namespace PDV.Tests
{
    // A database server that does not answer stops the start with the timeout text Program.Main shows;
    // the settings frmParametros saves (Configuracao.Salvar) are read back at the next start.
    public class InicioTests : IClassFixture<BancoPdv>
    {
        [Fact]
        public void ServidorQueNaoRespondeDaOTextoDeTempoExpirado()
        {
            var erro = Assert.Throws<Exception>(() => Util.ValidarConexao("127.0.0.1;Port=1"));
            Assert.Equal("Tempo de conexão expirado! Verifique o caminho do servidor", erro.Message);
        }

        [Fact]
        public void ConfiguracaoSalvaVoltaNaLeitura()
        {
            AppInfo.Local = "127.0.0.1";
            var configuracao = Configuracao.GetConfiguracao();
            configuracao.Telefone = "1144445555";
            configuracao.BalancaVelocidade = 4800;
            configuracao.Salvar();
            var lida = Configuracao.GetConfiguracao();
            Assert.Equal(("1144445555", configuracao.ImpressoraVelocidade, configuracao.BalancaTipoCaptura, 4800), (lida.Telefone, lida.ImpressoraVelocidade, lida.BalancaTipoCaptura, lida.BalancaVelocidade));
        }
    }
}
