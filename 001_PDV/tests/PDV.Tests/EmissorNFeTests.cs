using System.Linq;
using System.Security.Cryptography.Xml;
using System.Xml;
using Dapper;
using PDV.Emissor;
using PDV.Modelos;
using Xunit;

namespace PDV.Tests
{
    // CS-05: the NFC-e EmissorNFe builds is signed with the configured certificate and authorised by the
    // SEFAZ stand-in (MariaDB schema pdv with its seed, certificate and printer "PDF" from setup.sh; Xvfb).
    public class EmissorNFeTests : IClassFixture<BancoPdv>
    {
        [Fact]
        public void NFCeAssinadaEAutorizada()
        {
            AppInfo.Local = "127.0.0.1";
            AppInfo.Configuracao = Configuracao.GetConfiguracao();
            AppInfo.Terminal = Terminal.CarregarTerminal("1");
            var emissor = new EmissorNFe();
            using (var form = new frmInicializacao(emissor))
                emissor.InicializarEquipamento(form);

            var venda = Venda.NovaVenda(1, 0);
            Assert.True(emissor.IniciarVenda(venda));
            var item = new VendaItem { VendaID = venda.ID, ProdutoID = 1, Sequencia = 1, Codigo = "7891234567895", Descricao = "REFRIGERANTE", Unidade = "UN",
                Quantidade = 2, ValorUnitario = 5, ValorBruto = 10, ValorLiquido = 10, CST = "102", CFOP = "5102", NCM = "22021000" };
            Assert.True(emissor.VenderItem(item));
            using (var cn = Conexao.Inicializar(AppInfo.Local))
                cn.Connection.Execute(@"INSERT INTO vendaitem (VendaID, ProdutoID, Sequencia, Codigo, Descricao, Unidade, Quantidade, ValorUnitario, ValorBruto, ValorLiquido, CST, CFOP, NCM)
                    VALUES (@VendaID, @ProdutoID, @Sequencia, @Codigo, @Descricao, @Unidade, @Quantidade, @ValorUnitario, @ValorBruto, @ValorLiquido, @CST, @CFOP, @NCM)", item);

            emissor.EfetuarPagamento(new VendaPag { TituloTipo = "DINHEIRO", ValorInformado = 10, ValorPago = 10 });
            Assert.True(emissor.FinalizarVenda());

            using (var cn = Conexao.Inicializar(AppInfo.Local))
            {
                var nfce = cn.Connection.Query("SELECT Status, NumeroProtocolo, ChaveAcesso, Xml FROM vendanfce WHERE VendaID = @ID", new { venda.ID }).Single();
                Assert.Equal("Autorizada", (string)nfce.Status);
                Assert.Equal(15, ((string)nfce.NumeroProtocolo).Length);
                var xml = new XmlDocument { PreserveWhitespace = true };
                xml.LoadXml((string)nfce.Xml);
                var assinatura = new SignedXml(xml);
                assinatura.LoadXml((XmlElement)xml.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
                Assert.True(assinatura.CheckSignature());
                Assert.Equal("#NFe" + (string)nfce.ChaveAcesso, ((Reference)assinatura.SignedInfo.References[0]).Uri);
            }
        }
    }
}
