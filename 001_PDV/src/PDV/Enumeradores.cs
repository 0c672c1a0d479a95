/*
 * Enumerations shared across the point-of-sale code, covering item-check outcomes, working modes,
 * operation types and splash commands.
 */
namespace PDV
{
    /// <summary>
    /// The status passed to IFormInicializacao.ChecarItem and AdicionarEtapaVerificacao.
    /// </summary>
    public enum StatusVerificacaoItemEnum
    {
        Nenhum,
        Advertencia,
        Erro,
        Sucesso
    }

    public enum ModoTrabalho
    {
        Online,
        Offline,
        TelaDoCaixa
    }

    public enum TipoOperacaoEnum
    {
        CancelarVenda,
        CancelarItem,
        LiberarCreditoExcedido,
        LiberarInadimplente,
        AlterarPrecoVenda
    }

    public enum ComandoSplashEnum
    {
        AlterarDescricao
    }
}
