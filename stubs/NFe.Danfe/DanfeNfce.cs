// Stand-in for the NFe library's NFC-e DANFE (NFe.Danfe.Base / NFe.Danfe.Fast.NFCe): no layout engine, the note's data as lines plus the QR code.
using System;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using NFe.Utils;

namespace NFe.Danfe.Base
{
    public enum NfceDetalheVendaNormal { UmaLinha = 1, DuasLinhas = 2, ResumoCompleto = 0 }
    public enum NfceDetalheVendaContigencia { UmaLinha = 1, DuasLinhas = 2, ResumoCompleto = 0 }
    public enum NfceModoImpressao { TouchScreen = 0, Mouse = 1 }
    public enum NfceLayoutQrCode { UrlChaveAcesso = 0, Lateral = 1 }
}

namespace NFe.Danfe.Base.NFCe
{
    public class ConfiguracaoDanfeNfce
    {
        public ConfiguracaoDanfeNfce(NfceDetalheVendaNormal detalheVendaNormal, NfceDetalheVendaContigencia detalheVendaContigencia, byte[] logomarca,
            bool imprimeDescontoItem, float margemEsquerda, float margemDireita, NfceModoImpressao modoImpressao, bool documentoCancelado,
            NfceLayoutQrCode layoutQrCode, VersaoQrCode versaoQrCode)
        {
            // Only the item-discount and cancelled flags are kept. The logo, margins, detail
            // modes, print mode and QR code layout and version are dropped, while the real
            // configuration shapes the printed DANFE with them.
            ImprimeDescontoItem = imprimeDescontoItem;
            DocumentoCancelado = documentoCancelado;
        }

        internal bool ImprimeDescontoItem { get; }
        internal bool DocumentoCancelado { get; }
    }
}

namespace NFe.Danfe.Fast.NFCe
{
    using global::NFe.Classes;
    using global::NFe.Danfe.Base.NFCe;

    public class DanfeFrNfce
    {
        private readonly global::NFe.Classes.NFe _nfe;
        private readonly global::NFe.Classes.Protocolo.protNFe _prot;
        private readonly ConfiguracaoDanfeNfce _cfg;

        public DanfeFrNfce(nfeProc proc, ConfiguracaoDanfeNfce configuracaoDanfeNfce, string cIdToken, string csc, string arquivoRelatorio = "")
            : this(proc.NFe, configuracaoDanfeNfce, cIdToken, csc, arquivoRelatorio)
        {
            _prot = proc.protNFe;
        }

        public DanfeFrNfce(global::NFe.Classes.NFe nfe, ConfiguracaoDanfeNfce configuracaoDanfeNfce, string cIdToken, string csc, string arquivoRelatorio = "")
        {
            // cIdToken, csc and arquivoRelatorio are ignored: no template is loaded, and the QR
            // code comes only from an infNFeSupl.qrCode already in the note, unlike the real
            // class, which lays the DANFE out from a FastReport template.
            _nfe = nfe ?? throw new ArgumentNullException(nameof(nfe));
            _cfg = configuracaoDanfeNfce;
        }

        public void Imprimir(bool exibirDialogo = true, string impressora = "")
        {
            var relatorio = new FastReport.Report();
            relatorio.RegisterData(Dados());
            relatorio.PrintSettings.ShowDialog = exibirDialogo;
            relatorio.PrintSettings.Printer = impressora ?? "";
            relatorio.Print();
        }

        private DataSet Dados()
        {
            var inf = _nfe.infNFe;
            var ds = new DataSet();
            var emit = ds.Tables.Add("DANFE NFC-e");
            emit.Columns.Add("Emitente"); emit.Columns.Add("CNPJ"); emit.Columns.Add("IE"); emit.Columns.Add("Endereco");
            var end = inf.emit.enderEmit;
            emit.Rows.Add(inf.emit.xNome, inf.emit.CNPJ, inf.emit.IE, end == null ? "" : $"{end.xLgr}, {end.nro} - {end.xBairro} - {end.xMun}/{end.UF}");

            var itens = ds.Tables.Add("Itens");
            foreach (var c in new[] { "Codigo", "Descricao", "Qtde", "Un", "VlUnit", "VlTotal" }) itens.Columns.Add(c);
            foreach (var d in inf.det)
                itens.Rows.Add(d.prod.cProd, d.prod.xProd, d.prod.qCom.ToString("0.###"), d.prod.uCom, d.prod.vUnCom.ToString("N2"),
                    (_cfg?.ImprimeDescontoItem == true ? d.prod.vProd - (d.prod.vDesc ?? 0) + (d.prod.vOutro ?? 0) : d.prod.vProd).ToString("N2"));

            var tot = ds.Tables.Add("Totais");
            tot.Columns.Add("QtdeItens"); tot.Columns.Add("ValorTotal", typeof(decimal)); tot.Columns.Add("Descontos", typeof(decimal));
            tot.Columns.Add("Acrescimos", typeof(decimal)); tot.Columns.Add("ValorAPagar", typeof(decimal)); tot.Columns.Add("TributosTotais", typeof(decimal));
            var t = inf.total.ICMSTot;
            tot.Rows.Add(inf.det.Count, t.vProd, t.vDesc, t.vOutro, t.vNF, t.vTotTrib ?? 0);

            var pag = ds.Tables.Add("Pagamentos");
            pag.Columns.Add("Forma"); pag.Columns.Add("Valor", typeof(decimal));
            foreach (var d in (inf.pag ?? new System.Collections.Generic.List<global::NFe.Classes.Informacoes.Pagamento.pag>()).SelectMany(p => p.detPag))
                pag.Rows.Add(d.tPag.ToString().Substring(2), d.vPag);

            var cons = ds.Tables.Add("Consulta");
            foreach (var c in new[] { "Numero", "Serie", "Emissao", "Consulte", "Chave", "Protocolo", "Consumidor", "Situacao" }) cons.Columns.Add(c);
            var ide = inf.ide;
            var contingencia = ide.tpEmis != global::NFe.Classes.Informacoes.Identificacao.Tipos.TipoEmissao.teNormal;
            var chave = string.Join(" ", Enumerable.Range(0, 11).Select(i => inf.Id.Substring(3 + i * 4, 4)));
            cons.Rows.Add(ide.nNF, ide.serie, ide.dhEmi.ToString("dd/MM/yyyy HH:mm:ss"), _nfe.infNFeSupl?.urlChave, chave,
                _prot == null ? "" : $"{_prot.infProt.nProt} {_prot.infProt.dhRecbto:dd/MM/yyyy HH:mm:ss}",
                inf.dest == null ? "CONSUMIDOR NÃO IDENTIFICADO" : $"{inf.dest.CNPJ}{inf.dest.CPF} {inf.dest.xNome}",
                (_cfg?.DocumentoCancelado == true ? "CANCELADA " : "") + (contingencia ? "EMITIDA EM CONTINGÊNCIA" : "")
                + (ide.tpAmb == DFe.Classes.Flags.TipoAmbiente.Homologacao ? " EMITIDA EM AMBIENTE DE HOMOLOGAÇÃO - SEM VALOR FISCAL" : ""));

            if (!string.IsNullOrEmpty(_nfe.infNFeSupl?.qrCode))
            {
                var qr = ds.Tables.Add("QR Code");
                qr.Columns.Add("Imagem", typeof(Image));
                using (var gen = new QRCoder.QRCodeGenerator())
                using (var dados = gen.CreateQrCode(_nfe.infNFeSupl.qrCode, QRCoder.QRCodeGenerator.ECCLevel.M))
                    qr.Rows.Add(Image.FromStream(new MemoryStream(new QRCoder.PngByteQRCode(dados).GetGraphic(4))));
            }
            return ds;
        }
    }
}
