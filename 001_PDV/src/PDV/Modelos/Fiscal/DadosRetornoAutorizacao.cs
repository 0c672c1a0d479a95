/*
 * Carries an authorization reply: the Cstat code, its message, the NFe library's infProt and the
 * access key.
 */
using NFe.Classes.Protocolo;

namespace PDV.Modelos.Fiscal
{
    public class DadosRetornoAutorizacao
    {
        #region Propriedades

        public int Cstat { get; set; }
        public string MensagemRetorno { get; set; }
        public infProt InfProt { get; set; }
        public string ChaveAcesso { get; set; }

        #endregion Propriedades
    }
}
