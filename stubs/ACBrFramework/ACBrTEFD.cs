// Stand-in for ACBrFramework's ACBrTEFD (card terminal and its TEF server): approves a transaction and raises the events of the exchange.
using System;
using System.Collections.Generic;
using System.Threading;

namespace ACBrFramework.TEFD
{
    /// <summary>Gerenciadores padrão (GP); o nome é o texto gravado em pdv_titulos.processador_tef.</summary>
    public enum TefTipo
    {
        Nenhum = 0,
        TEFDial,
        TEFDisc,
        HiperTEF,
        CliSiTef,
        VeSPague,
        PayGo,
        Cielo_Lio,
        SmartPos_PayGo
    }

    public enum InfoECF { EstadoECF = 0, SubTotal = 1, TotalAPagar = 2 }
    public enum RetornoECF { Pagamento = 0, Livre = 1, Venda = 2, Relatorio = 3 }

    public class Resp
    {
        public string NomeAdministradora { get; internal set; }
        public string Rede { get; internal set; }
        public string CodigoAutorizacaoTransacao { get; internal set; }
        public string NSU { get; internal set; }
        public bool Debito { get; internal set; }
    }

    public class ExibeMensagemEventArgs : EventArgs { public string Mensagem { get; internal set; } }
    public class AguardaRespEventArgs : EventArgs { }
    public class BloqueiaMouseTecladoEventArgs : EventArgs { }
    public class ExecutaAcaoEventArgs : EventArgs { }
    public class ComandaECFEventArgs : EventArgs { public bool RetornoECF { get; set; } }
    public class ComandaECFSubtotalizaEventArgs : EventArgs { }
    public class ComandaECFPagamentoEventArgs : EventArgs { public bool RetornoECF { get; set; } }
    public class ComandaECFAbreVinculadoEventArgs : EventArgs { }
    public class ComandaECFImprimeViaEventArgs : EventArgs { }
    public class InfoECFEventArgs : EventArgs
    {
        public InfoECF Operacao { get; internal set; }
        public RetornoECF RetornoECF { get; set; }
        public decimal Value { get; set; }
    }
    public class AntesFinalizarRequisicaoEventArgs : EventArgs { }
    public class DepoisConfirmarTransacoesEventArgs : EventArgs { }
    public class AntesCancelarTransacaoEventArgs : EventArgs { }
    public class DepoisCancelarTransacoesEventArgs : EventArgs { }
    public class MudaEstadoReqEventArgs : EventArgs { }
    public class MudaEstadoRespEventArgs : EventArgs { }

    /// <summary>
    /// CRT pergunta ao PDV o estado e o subtotal (OnInfoECF), aprova o valor quando o GP está inicializado,
    /// o valor é positivo e cabe no subtotal, e guarda a resposta em RespostasPendentes até a confirmação.
    /// </summary>
    public class ACBrTEFD
    {
        /// <summary>
        /// NSUs come from this static counter, seeded from the clock, rather than from the card
        /// network.
        /// </summary>
        private static long _nsu = DateTime.UtcNow.Ticks / TimeSpan.TicksPerSecond % 1000000;
        private TefTipo? _gp;

        public bool MultiplosCartoes { get; set; }
        public bool AutoEfetuarPagamento { get; set; }
        public bool AutoFinalizarCupom { get; set; }
        public List<Resp> RespostasPendentes { get; } = new List<Resp>();

        public event EventHandler<ExibeMensagemEventArgs> OnExibeMensagem;
        public event EventHandler<AguardaRespEventArgs> OnAguardaResp;
        public event EventHandler<BloqueiaMouseTecladoEventArgs> OnBloqueiaMouseTeclado;
        public event EventHandler<ExecutaAcaoEventArgs> OnRestauraFocoAplicacao;
        public event EventHandler<ExecutaAcaoEventArgs> OnLimpaTeclado;
        public event EventHandler<ComandaECFEventArgs> OnComandaECF;
        public event EventHandler<ComandaECFSubtotalizaEventArgs> OnComandaECFSubtotaliza;
        public event EventHandler<ComandaECFPagamentoEventArgs> OnComandaECFPagamento;
        public event EventHandler<ComandaECFAbreVinculadoEventArgs> OnComandaECFAbreVinculado;
        public event EventHandler<ComandaECFImprimeViaEventArgs> OnComandaECFImprimeVia;
        public event EventHandler<InfoECFEventArgs> OnInfoECF;
        public event EventHandler<AntesFinalizarRequisicaoEventArgs> OnAntesFinalizarRequisicao;
        public event EventHandler<DepoisConfirmarTransacoesEventArgs> OnDepoisConfirmarTransacoes;
        public event EventHandler<AntesCancelarTransacaoEventArgs> OnAntesCancelarTransacao;
        public event EventHandler<DepoisCancelarTransacoesEventArgs> OnDepoisCancelarTransacoes;
        public event EventHandler<MudaEstadoReqEventArgs> OnMudaEstadoReq;
        public event EventHandler<MudaEstadoRespEventArgs> OnMudaEstadoResp;

        public void Initializar(TefTipo gp)
        {
            if (gp == TefTipo.Nenhum) throw new ArgumentException("Gerenciador padrão não informado.");
            _gp = gp;
        }

        /// <summary>
        /// No GP is contacted here, unlike ACBr, which exchanges the request with the configured
        /// GP. Approval is decided from the value and the subtotal the PDV reports, so 50 against a
        /// subtotal of 30 is refused, and a refusal only raises OnExibeMensagem with a fixed text.
        /// </summary>
        public bool CRT(decimal valor, string indiceFPG_ECF, string documentoVinculado, int moeda)
        {
            if (_gp == null) throw new InvalidOperationException("TEF não inicializado.");
            var estado = Info(InfoECF.EstadoECF);
            var subtotal = Info(InfoECF.SubTotal).Value;
            if (estado.RetornoECF != RetornoECF.Pagamento && estado.RetornoECF != RetornoECF.Venda)
                return false;

            OnBloqueiaMouseTeclado?.Invoke(this, new BloqueiaMouseTecladoEventArgs());
            OnMudaEstadoReq?.Invoke(this, new MudaEstadoReqEventArgs());
            OnAguardaResp?.Invoke(this, new AguardaRespEventArgs());
            OnMudaEstadoResp?.Invoke(this, new MudaEstadoRespEventArgs());
            OnAntesFinalizarRequisicao?.Invoke(this, new AntesFinalizarRequisicaoEventArgs());
            OnRestauraFocoAplicacao?.Invoke(this, new ExecutaAcaoEventArgs());

            bool aprovado = valor > 0 && (subtotal <= 0 || valor <= subtotal);
            if (!aprovado)
            {
                OnExibeMensagem?.Invoke(this, new ExibeMensagemEventArgs { Mensagem = "TRANSACAO NEGADA - VALOR INVALIDO" });
                return false;
            }

            var pagamento = new ComandaECFPagamentoEventArgs();
            OnComandaECFPagamento?.Invoke(this, pagamento);
            if (!pagamento.RetornoECF) return false;

            var nsu = Interlocked.Increment(ref _nsu).ToString("000000");
            if (!MultiplosCartoes) RespostasPendentes.Clear();
            RespostasPendentes.Add(new Resp
            {
                NomeAdministradora = _gp.ToString().ToUpperInvariant(),
                Rede = _gp.ToString(),
                NSU = nsu,
                CodigoAutorizacaoTransacao = (decimal.Truncate(valor * 100) % 1000).ToString("000") + nsu.Substring(3),
                Debito = _gp == TefTipo.SmartPos_PayGo
            });
            return true;
        }

        /// <summary>
        /// Confirming only raises the vinculado and via events and empties the list; nothing is
        /// sent to a GP.
        /// </summary>
        public void ConfirmarTransacoesPendentes()
        {
            if (RespostasPendentes.Count == 0) return;
            OnComandaECFAbreVinculado?.Invoke(this, new ComandaECFAbreVinculadoEventArgs());
            OnComandaECFImprimeVia?.Invoke(this, new ComandaECFImprimeViaEventArgs());
            OnComandaECF?.Invoke(this, new ComandaECFEventArgs());
            RespostasPendentes.Clear();
            OnDepoisConfirmarTransacoes?.Invoke(this, new DepoisConfirmarTransacoesEventArgs());
        }

        private InfoECFEventArgs Info(InfoECF operacao)
        {
            var e = new InfoECFEventArgs { Operacao = operacao, RetornoECF = RetornoECF.Livre };
            OnInfoECF?.Invoke(this, e);
            return e;
        }
    }
}
