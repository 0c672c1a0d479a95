/*
 * Lets equipment startup report its verification as a check begun, items or steps with a status,
 * and a conclusion.
 */
namespace PDV.Interfaces
{
    public interface IFormInicializacao
    {
        void InicioVerificacao(string descricao);
        /// <summary>
        /// When no message is passed, the default "Campo não informado." is used.
        /// </summary>
        void ChecarItem(bool condicao, string descricao, StatusVerificacaoItemEnum status, string mensagem = "Campo não informado.");
        void AdicionarEtapaVerificacao(string descricao, StatusVerificacaoItemEnum status,string mensagem);
        void ConcluirVerificacao();
    }
}
