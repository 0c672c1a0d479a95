/*
 * Connects the point of sale to a card payment manager through the ACBr TEF component, held in one
 * static instance shared by the whole process. InicializarGP must run first: it creates and
 * configures that instance, or on later calls only re-initializes it for another manager type. CRT
 * then asks for card authorizations, and ConfirmarTransacoes confirms all of them at once. While a
 * request runs, the component calls back into this class for point-of-sale data, which comes from
 * the attached Venda.
 */
using ACBrFramework.TEFD;
using PDV.Modelos;
using System;

namespace PDV.GerenciadorTEF
{
    public static class TEF
    {
        /// <summary>
        /// Null until the first InicializarGP call, so CRT or ConfirmarTransacoes called before it
        /// throws NullReferenceException.
        /// </summary>
        static ACBrTEFD _TEFD;
        /// <summary>
        /// Read by EnviarDadosPDVTEF for the subtotal, so it must be attached before CRT runs.
        /// </summary>
        public static Venda Venda;
        /// <summary>
        /// Set by each approved CRT and cleared only by ConfirmarTransacoes.
        /// </summary>
        public static bool AutorizacoesPendentes;

        #region Metodos

        static TEF()
        {

        }

        #region ACBr

        public static void InicializarGP(string tipoGerenciador)
        {
            // Enum.Parse is case-sensitive and throws ArgumentException if the name is not a
            // TefTipo member.
            TefTipo gp = (TefTipo)Enum.Parse(typeof(TefTipo), tipoGerenciador);

            if (_TEFD == null)
                _TEFD = new ACBrTEFD();
            else
            {
                // A later call only re-initializes with the new type; the settings and handlers
                // from the first call are kept.
                _TEFD.Initializar(gp);
                return;
            }

            // Several cards may pay one sale, and payment and receipt closing are left to the
            // point of sale.
            _TEFD.MultiplosCartoes = true;
            _TEFD.AutoEfetuarPagamento = false;
            _TEFD.AutoFinalizarCupom = false;
            // The handlers are attached once, when the instance is made.
            _TEFD.OnExibeMensagem += TEFD_OnExibeMensagem;
            _TEFD.OnAguardaResp += TEFD_OnAguardaResp;
            _TEFD.OnBloqueiaMouseTeclado += _TEFD_OnBloqueiaMouseTeclado;
            _TEFD.OnRestauraFocoAplicacao += _TEFD_OnRestauraFocoAplicacao;
            _TEFD.OnLimpaTeclado += _TEFD_OnLimpaTeclado;
            _TEFD.OnComandaECF += _TEFD_OnComandaECF;
            _TEFD.OnComandaECFSubtotaliza += _TEFD_OnComandaECFSubtotaliza;
            _TEFD.OnComandaECFPagamento += _TEFD_OnComandaECFPagamento;
            _TEFD.OnComandaECFAbreVinculado += _TEFD_OnComandaECFAbreVinculado;
            _TEFD.OnComandaECFImprimeVia += _TEFD_OnComandaECFImprimeVia;
            _TEFD.OnInfoECF += EnviarDadosPDVTEF;
            _TEFD.OnAntesFinalizarRequisicao += _TEFD_OnAntesFinalizarRequisicao;
            _TEFD.OnDepoisConfirmarTransacoes += _TEFD_OnDepoisConfirmarTransacoes;
            _TEFD.OnAntesCancelarTransacao += _TEFD_OnAntesCancelarTransacao;
            _TEFD.OnDepoisCancelarTransacoes += _TEFD_OnDepoisCancelarTransacoes;
            _TEFD.OnMudaEstadoReq += _TEFD_OnMudaEstadoReq;
            _TEFD.OnMudaEstadoResp += _TEFD_OnMudaEstadoResp;
            _TEFD.Initializar(gp);
        }

        private static void _TEFD_OnMudaEstadoResp(object sender, MudaEstadoRespEventArgs e)
        {

        }

        private static void _TEFD_OnMudaEstadoReq(object sender, MudaEstadoReqEventArgs e)
        {

        }

        private static void _TEFD_OnDepoisCancelarTransacoes(object sender, DepoisCancelarTransacoesEventArgs e)
        {

        }

        private static void _TEFD_OnAntesCancelarTransacao(object sender, AntesCancelarTransacaoEventArgs e)
        {

        }

        private static void _TEFD_OnDepoisConfirmarTransacoes(object sender, DepoisConfirmarTransacoesEventArgs e)
        {

        }

        private static void _TEFD_OnAntesFinalizarRequisicao(object sender, AntesFinalizarRequisicaoEventArgs e)
        {

        }

        /// <summary>
        /// Answers the component's data queries: the state is always Pagamento, the subtotal is the
        /// sale's net value and the total still to pay is reported as 0.
        /// </summary>
        private static void EnviarDadosPDVTEF(object sender, InfoECFEventArgs e)
        {
            if (e.Operacao == InfoECF.EstadoECF)
                e.RetornoECF = RetornoECF.Pagamento;
            else if (e.Operacao == InfoECF.SubTotal)
                e.Value = Venda.ValorLiquido;
            else if (e.Operacao == InfoECF.TotalAPagar)
            {
                InfoECFEventArgs e2 = e;
                e2.Value = 0M;
            }
        }

        private static void _TEFD_OnComandaECFImprimeVia(object sender, ComandaECFImprimeViaEventArgs e)
        {

        }

        private static void _TEFD_OnComandaECFAbreVinculado(object sender, ComandaECFAbreVinculadoEventArgs e)
        {

        }

        private static void _TEFD_OnComandaECFPagamento(object sender, ComandaECFPagamentoEventArgs e)
        {
            // Reports success so the component treats the command as done.
            e.RetornoECF = true;
        }

        private static void _TEFD_OnComandaECFSubtotaliza(object sender, ComandaECFSubtotalizaEventArgs e)
        {

        }

        private static void _TEFD_OnComandaECF(object sender, ComandaECFEventArgs e)
        {
            // Every command is reported as done.
            e.RetornoECF = true;
        }

        private static void _TEFD_OnLimpaTeclado(object sender, ExecutaAcaoEventArgs e)
        {

        }

        private static void _TEFD_OnRestauraFocoAplicacao(object sender, ExecutaAcaoEventArgs e)
        {

        }

        private static void _TEFD_OnBloqueiaMouseTeclado(object sender, BloqueiaMouseTecladoEventArgs e)
        {

        }

        private static void TEFD_OnAguardaResp(object sender, AguardaRespEventArgs e)
        {

        }

        private static void TEFD_OnExibeMensagem(object sender, ExibeMensagemEventArgs e)
        {
            // The card issuer's text is appended directly after the colon, with no space between
            // them.
            Util.Mensagem("Mensagem da Administradora do Cartão de Crédito:" + e.Mensagem);
        }

        /// <summary>
        /// Requests one card authorization for valor and returns what the component reported for
        /// it.
        /// </summary>
        public static DadosAutorizacao CRT(decimal valor, string indicePag = "")
        {
            // The last two arguments are always an empty string and 0.
            if (_TEFD.CRT(valor, indicePag, "", 0))
            {
                AutorizacoesPendentes = true;
                // Because several cards are allowed, pending responses pile up, so the newest is
                // the last one: after a second card, Count is 2 and index 1 is read.
                Resp ultimaTransacao = _TEFD.RespostasPendentes[_TEFD.RespostasPendentes.Count - 1]; // Ultima resposta
                return new DadosAutorizacao()
                {
                    Autorizado = true,
                    Administradora = ultimaTransacao.NomeAdministradora,
                    Rede = ultimaTransacao.Rede,
                    CodigoAutorizacao = ultimaTransacao.CodigoAutorizacaoTransacao,
                    NSU = ultimaTransacao.NSU,
                    TipoOperacao = (ultimaTransacao.Debito) ? "Debito" : "Credito"
                };
            }
            else
                return new DadosAutorizacao()
                {
                    Autorizado = false
                };
        }

        /// <summary>
        /// Confirms every pending authorization together, whether there was one card or several.
        /// </summary>
        public static void ConfirmarTransacoes()
        {
            _TEFD.ConfirmarTransacoesPendentes();
            AutorizacoesPendentes = false;
            // The sale is done: frmPagamento attaches the next one when none is attached.
            Venda = null;
        }

        #endregion

        #endregion
    }
}
