/*
 * Defines the emitter that the sale flow calls, with startup, item, subtotal, payment,
 * finalization and cancellation steps, each returning a bool. EmissorPadrao's implementation needs
 * IniciarVenda called before FinalizarVenda.
 */
namespace PDV.Interfaces
{
    public interface IEmissor
    {
        /// <summary>
        /// Receives the startup form so that checks can be reported while the equipment starts.
        /// </summary>
        bool InicializarEquipamento(IFormInicializacao formInicializacao);
        bool IniciarVenda(PDV.Modelos.Venda venda, PDV.Modelos.Cliente cliente = null);
        bool VenderItem(PDV.Modelos.VendaItem item);
        bool Subtotalizar(decimal desconto = 0, decimal acrescimo = 0);
        /// <summary>
        /// The two overloads take a payment either as an amount with a form code or as a VendaPag.
        /// </summary>
        bool EfetuarPagamento(decimal valorPagamento, string codigoFormaPagamento = "");
        bool EfetuarPagamento(PDV.Modelos.VendaPag vendaPag);
        bool FinalizarVenda(string numeroDAV = "", string numeroPV = "");
        bool CancelarItem(PDV.Modelos.VendaItem item);
        bool CancelarVenda();
        bool CancelarUltimaVenda();
        bool ImprimirVendaPrazo();
        bool PermitirTrocoCartao { get; }
        decimal ValorMaximoTrocoCartao { get; }
    }
}
