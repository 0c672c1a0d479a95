using System;
using System.Windows.Forms;
using Xunit;

namespace PDV.Tests
{
    // An operator without the permission asks a supervisor (frmAutorizacao); one who lacks it too, or a
    // cancelled dialog, refuses; the gerente grants; a user who has it is not asked.
    public class PermissaoTests : IClassFixture<BancoPdv>
    {
        static Action<Form> Autorizar(string usuario, string senha) => f => Dialogos.Executar(f, "Autorizar", ("txtUsuario", usuario), ("txtSenha", senha));

        [Fact]
        public void SupervisorAutorizaOQueOOperadorNaoPode()
        {
            AppInfo.Local = "127.0.0.1";
            using (Dialogos.Responder(Autorizar("caixa", "123"), f => f.DialogResult = DialogResult.Cancel, Autorizar("gerente", "456")))
            {
                Assert.False(Util.VerificarPermissao(1, TipoOperacaoEnum.CancelarItem));
                Assert.False(Util.VerificarPermissao(1, TipoOperacaoEnum.CancelarItem));
                Assert.True(Util.VerificarPermissao(1, TipoOperacaoEnum.CancelarItem));
                Assert.True(Util.VerificarPermissao(2, TipoOperacaoEnum.CancelarVenda));
            }
        }
    }
}
