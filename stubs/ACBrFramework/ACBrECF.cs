// Stand-in for ACBrFramework's ACBrECF (fiscal printer): keeps the coupon state the PDV drives and prints the closed coupon on the default printer.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;

namespace ACBrFramework
{
    /// <summary>Porta serial da impressora.</summary>
    public class ACBrDevice
    {
        public string Porta { get; set; }
        public int Baud { get; set; }
    }
}

namespace ACBrFramework.ECF
{
    /// <summary>Modelos de ECF; o nome é o texto gravado em Configuracao.ImpressoraModelo.</summary>
    public enum ModeloECF
    {
        Nenhum = 0,
        NaoFiscal,
        Bematech,
        Sweda,
        Daruma,
        Schalter,
        Mecaf,
        Yanco,
        DataRegis,
        Urano,
        ICash,
        Quattro,
        FiscNET,
        Epson,
        NCR,
        SwedaSTX,
        Elgin
    }

    public enum EstadoECF
    {
        NaoInicializada = 0,
        Livre = 1,
        Desconhecido = 2,
        Venda = 3,
        Pagamento = 4
    }

    public class FormaPagamento
    {
        public string Indice { get; set; }
        public string Descricao { get; set; }
    }

    /// <summary>
    /// Cupom fiscal em memória: Livre -> AbreCupom -> Venda (itens) -> SubtotalizaCupom -> Pagamento
    /// (pagamentos) -> FechaCupom -> Livre, com as recusas que a impressora dá fora dessa ordem.
    /// </summary>
    public class ACBrECF
    {
        private bool _ativo;
        private readonly List<(string Codigo, decimal Total, bool Cancelado)> _itens = new List<(string, decimal, bool)>();
        private readonly List<string> _linhas = new List<string>();
        private decimal _pago;
        private int _coo;
        private FormaPagamento[] _formas;

        public ModeloECF Modelo { get; set; }
        public ACBrDevice Device { get; } = new ACBrDevice();
        public EstadoECF Estado { get; private set; } = EstadoECF.NaoInicializada;
        public FormaPagamento[] FormasPagamento => _formas;

        /// <summary>
        /// Ativar only checks that Modelo, Device.Porta and Device.Baud are set. The ACBr class
        /// also opens the serial port and talks to the printer, so a missing ECF fails there but
        /// not here.
        /// </summary>
        public void Ativar()
        {
            if (Modelo == ModeloECF.Nenhum) throw new InvalidOperationException("Modelo de ECF não definido.");
            if (string.IsNullOrEmpty(Device.Porta)) throw new InvalidOperationException("Porta do ECF não definida.");
            if (Device.Baud <= 0) throw new InvalidOperationException("Velocidade da porta do ECF inválida.");
            _ativo = true;
            Estado = EstadoECF.Livre;
        }

        /// <summary>Lê a tabela de formas de pagamento programada na impressora (a programação de fábrica deste ECF).</summary>
        public void CarregaFormasPagamento()
        {
            Exigir(true);
            // The indices 01 to 03 come from this fixed list, not from the printer as in ACBr, so
            // EfetuaPagamento accepts only these three codes.
            _formas = new[] { "DINHEIRO", "CHEQUE", "CARTAO" }.Select((d, i) => new FormaPagamento { Indice = (i + 1).ToString("00"), Descricao = d }).ToArray();
        }

        public void AbreCupom()
        {
            Exigir(Estado == EstadoECF.Livre, "Cupom já aberto.");
            _itens.Clear();
            _linhas.Clear();
            _pago = 0;
            Estado = EstadoECF.Venda;
        }

        /// <summary>descontoPorc é o desconto em percentual sobre o total do item.</summary>
        public void VendeItem(string codigo, string descricao, string aliquotaICMS, decimal qtd, decimal valorUnitario, decimal descontoPorc, string unidade)
        {
            Exigir(Estado == EstadoECF.Venda, "Cupom não está em venda.");
            if (qtd <= 0 || valorUnitario < 0) throw new ArgumentException("Quantidade ou valor inválido.");
            _itens.Add((codigo, Math.Round(qtd * valorUnitario * (1 - descontoPorc / 100m), 2), false));
            _linhas.Add($"{_itens.Count:000} {codigo} {descricao} {qtd:0.###} {unidade} x {valorUnitario:N2} {aliquotaICMS} {_itens[_itens.Count - 1].Total:N2}");
        }

        /// <summary>Cancela o item pela sua ordem no cupom (1 = primeiro).</summary>
        public void CancelaItemVendido(int numItem)
        {
            Exigir(Estado == EstadoECF.Venda, "Cupom não está em venda.");
            if (numItem < 1 || numItem > _itens.Count || _itens[numItem - 1].Cancelado)
                throw new ArgumentException("Item " + numItem + " não pode ser cancelado.");
            _itens[numItem - 1] = (_itens[numItem - 1].Codigo, _itens[numItem - 1].Total, true);
            _linhas.Add($"ITEM {numItem:000} CANCELADO -{_itens[numItem - 1].Total:N2}");
        }

        public void SubtotalizaCupom()
        {
            Exigir(Estado == EstadoECF.Venda, "Cupom não está em venda.");
            if (!_itens.Any(i => !i.Cancelado)) throw new InvalidOperationException("Cupom sem itens.");
            Estado = EstadoECF.Pagamento;
        }

        public void EfetuaPagamento(string codFormaPagto, decimal valor)
        {
            Exigir(Estado == EstadoECF.Pagamento, "Cupom não está em pagamento.");
            if (_formas == null || !_formas.Any(f => f.Indice == codFormaPagto)) throw new ArgumentException("Forma de pagamento " + codFormaPagto + " não programada.");
            if (valor <= 0) throw new ArgumentException("Valor de pagamento inválido.");
            _pago += valor;
            _linhas.Add($"{_formas.First(f => f.Indice == codFormaPagto).Descricao} {valor:N2}");
        }

        public void FechaCupom()
        {
            Exigir(Estado == EstadoECF.Pagamento, "Cupom não está em pagamento.");
            var total = _itens.Where(i => !i.Cancelado).Sum(i => i.Total);
            if (_pago < total) throw new InvalidOperationException("Pagamento menor que o total do cupom.");
            // The COO is a counter of this object that starts at 1, not the printer's own counter
            // that ACBr reports.
            _linhas.Insert(0, $"CUPOM FISCAL  COO {++_coo:000000}  {DateTime.Now:dd/MM/yyyy HH:mm:ss}");
            _linhas.AddRange(new[] { $"TOTAL R$ {total:N2}", $"TROCO R$ {_pago - total:N2}", $"{Modelo} {Device.Porta}" });
            Imprimir(_linhas.ToArray());
            Estado = EstadoECF.Livre;
        }

        /// <summary>
        /// The closed coupon goes to the Windows default printer through PrintDocument, instead of
        /// to the fiscal printer's port.
        /// </summary>
        private static void Imprimir(string[] linhas)
        {
            using (var doc = new PrintDocument { DocumentName = "Cupom fiscal" })
            using (var fonte = new Font(FontFamily.GenericMonospace, 8))
            {
                doc.PrintPage += (s, e) => e.Graphics.DrawString(string.Join(Environment.NewLine, linhas), fonte, Brushes.Black, e.MarginBounds.Location);
                doc.Print();
            }
        }

        public void CancelaCupom()
        {
            Exigir(Estado == EstadoECF.Venda || Estado == EstadoECF.Pagamento, "Não há cupom aberto.");
            _itens.Clear();
            _pago = 0;
            Estado = EstadoECF.Livre;
        }

        private void Exigir(bool condicao, string mensagem = null)
        {
            if (!_ativo) throw new InvalidOperationException("ECF não ativado.");
            if (!condicao) throw new InvalidOperationException(mensagem);
        }
    }
}
