using System.Linq;
using System.Security.Cryptography.Xml;
using System.Xml;
using Dapper;
using PDV.Emissor;
using PDV.Modelos;
using Xunit;

namespace PDV.Tests
{
    // The NFC-e EmissorNFe builds is signed with the configured certificate and authorised by the
    // SEFAZ stand-in (MariaDB schema pdv with its seed, certificate and printer "PDF" from setup.sh; Xvfb).
    public class EmissorNFeTests : IClassFixture<BancoPdv>
    {
        // As frmPrincipal and frmPagamento drive the emitter: start, item, payment, finish; gives the vendanfce row.
        static dynamic Emitir(string cnpj = null, EmissorNFe emissor = null, string regime = "1", string cst = "102")
        {
            AppInfo.Local = "127.0.0.1";
            AppInfo.Configuracao = Configuracao.GetConfiguracao();
            AppInfo.Terminal = Terminal.CarregarTerminal("1");
            emissor = emissor ?? new EmissorNFe();
            using (var form = new frmInicializacao(emissor))
                emissor.InicializarEquipamento(form);
            AppInfo.Configuracao.CNPJ = cnpj ?? AppInfo.Configuracao.CNPJ;
            AppInfo.Configuracao.RegimeTributario = regime;

            var venda = Venda.NovaVenda(1, 0);
            Assert.True(emissor.IniciarVenda(venda));
            var item = new VendaItem { VendaID = venda.ID, ProdutoID = 1, Sequencia = 1, Codigo = "7891234567895", Descricao = "REFRIGERANTE", Unidade = "UN",
                Quantidade = 2, ValorUnitario = 5, ValorBruto = 10, ValorLiquido = 10, CST = cst, CFOP = "5102", NCM = "22021000" };
            Assert.True(emissor.VenderItem(item));
            using (var cn = Conexao.Inicializar(AppInfo.Local))
                cn.Connection.Execute(@"INSERT INTO vendaitem (VendaID, ProdutoID, Sequencia, Codigo, Descricao, Unidade, Quantidade, ValorUnitario, ValorBruto, ValorLiquido, CST, CFOP, NCM)
                    VALUES (@VendaID, @ProdutoID, @Sequencia, @Codigo, @Descricao, @Unidade, @Quantidade, @ValorUnitario, @ValorBruto, @ValorLiquido, @CST, @CFOP, @NCM)", item);

            emissor.EfetuarPagamento(new VendaPag { TituloTipo = "DINHEIRO", ValorInformado = 10, ValorPago = 10 });
            Assert.True(emissor.FinalizarVenda());
            using (var cn = Conexao.Inicializar(AppInfo.Local))
                return cn.Connection.Query("SELECT Numero, Status, NumeroProtocolo, ChaveAcesso, MensagemSefaz, Xml FROM vendanfce WHERE VendaID = @ID", new { venda.ID }).Single();
        }

        static void AssinaturaConfere(dynamic nfce)
        {
            var xml = new XmlDocument { PreserveWhitespace = true };
            xml.LoadXml((string)nfce.Xml);
            var assinatura = new SignedXml(xml);
            assinatura.LoadXml((XmlElement)xml.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
            Assert.True(assinatura.CheckSignature());
            Assert.Equal("#NFe" + (string)nfce.ChaveAcesso, ((Reference)assinatura.SignedInfo.References[0]).Uri);
        }

        [Fact]
        public void NFCeAssinadaEAutorizada()
        {
            var nfce = Emitir();
            Assert.Equal("Autorizada", (string)nfce.Status);
            Assert.Equal(15, ((string)nfce.NumeroProtocolo).Length);
            AssinaturaConfere(nfce);
            // A CSOSN out of the NFC-e's list is refused when the item is sold (Simples Nacional: the last three digits).
            Assert.Throws<System.Exception>(() => new EmissorNFe().VenderItem(new VendaItem { NCM = "22021000", CFOP = "5102", CST = "0101" }));
            // The next note of the terminal's series takes the next number. A regime-normal company's CST 40
            // item (compared by its last two digits) carries its ICMS40 group.
            var seguinte = Emitir(regime: "3", cst: "040");
            Assert.Equal((int)nfce.Numero + 1, (int)seguinte.Numero);
            Assert.Contains("<ICMS40><orig>0</orig><CST>40</CST></ICMS40>", (string)seguinte.Xml);
        }

        [Fact]
        public void RecusadaPelaSefazNaoFinalizaAVenda()
        {
            // A company CNPJ the certificate does not carry: the SEFAZ refuses the note (213), which is
            // neither stored nor printed in contingency; the operator sees the reason.
            var emissor = new EmissorNFe();
            var erro = Assert.Throws<System.Exception>(() => Emitir("99888777000166", emissor));
            Assert.StartsWith("Rejeição", erro.Message);
            // The next sale on the same emitter carries its own payment alone.
            var nfce = Emitir(emissor: emissor);
            Assert.Equal("Autorizada", (string)nfce.Status);
            Assert.Single(System.Text.RegularExpressions.Regex.Matches((string)nfce.Xml, "<detPag>"));
        }
    }
}
