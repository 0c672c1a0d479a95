/*
 * Issues an NFC-e for the current sale in the order the IEmissor calls expect.
 * InicializarEquipamento checks the emitter, CSC, certificate and schema settings and builds
 * AppInfo.ConfigNFe. IniciarVenda keeps the sale and empties the payment list, VenderItem checks
 * each item's tax codes, and EfetuarPagamento collects payments. FinalizarVenda builds the note
 * from the sale's items and the collected payments, signs it and sends it synchronously to the
 * SEFAZ; a rejection stops the sale, and any other outcome short of authorization re-signs the
 * note as offline contingency. In both cases the DANFE is printed and a vendanfce row is written,
 * and the highest number per series and terminal in that table gives the next note number.
 */
using DevExpress.XtraEditors;
using DFe.Classes.Flags;
using DFe.Utils;
using FastReport;
using MySql.Data.MySqlClient;
using NFe.Classes;
using NFe.Classes.Informacoes;
using NFe.Classes.Informacoes.Destinatario;
using NFe.Classes.Informacoes.Detalhe;
using NFe.Classes.Informacoes.Detalhe.Tributacao;
using NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual;
using NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.Tipos;
using NFe.Classes.Informacoes.Emitente;
using NFe.Classes.Informacoes.Identificacao;
using NFe.Classes.Informacoes.Identificacao.Tipos;
using NFe.Classes.Informacoes.Pagamento;
using NFe.Classes.Informacoes.Total;
using NFe.Classes.Informacoes.Transporte;
using NFe.Classes.Protocolo;
using NFe.Classes.Servicos.Tipos;
using NFe.Danfe.Fast.NFCe;
using NFe.Servicos;
using NFe.Servicos.Retorno;
using NFe.Utils;
using NFe.Utils.InformacoesSuplementares;
using NFe.Utils.NFe;
using PDV.Interfaces;
using PDV.Modelos;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Windows.Forms;

namespace PDV.Emissor
{
    public class EmissorNFe : IEmissor
    {
        /// <summary>
        /// Set only by IniciarVenda and read by NFCeFinalizarVenda (client, items, ID) and by
        /// ImprimirVendaPrazo. It stays null until IniciarVenda succeeds, so calling those methods
        /// earlier ends in a NullReferenceException.
        /// </summary>
        private Venda VendaAtual;
        /// <summary>
        /// Values of VendaPag.TipoOperacao that count as integrated card terminals. A matching
        /// payment gets a card group with its authorization code. Its form is set to credit for the
        /// first entry and to debit for the other, whatever TituloTipo says.
        /// </summary>
        private readonly string[] GerenciadorIntegrado = { "Cielo_Lio", "SmartPos_PayGo" };
        /// <summary>
        /// Tax codes VenderItem accepts after trimming. Under Simples Nacional the code is cut to
        /// three characters, so only the three-digit entries can match. Otherwise it is cut to two,
        /// so only the two-digit entries can match.
        /// </summary>
        private string[] cstsCstValidos = { "00", "20", "40", "41", "90", "102", "103", "300", "400", "500", "900" };
        /// <summary>
        /// Filled by EfetuarPagamento and emptied by IniciarVenda and by FinalizarVenda after the
        /// note is done. Each entry becomes one detPag of the note, in the order it was added.
        /// </summary>
        private List<VendaPag> pagamentos = new List<VendaPag>();

        /// <summary>
        /// Construtor padrão
        /// </summary>
        public EmissorNFe()
        {

        }

        /// <summary>
        /// Informa se esta impressora aceita troco em cartão
        /// </summary>
        public bool PermitirTrocoCartao => true;

        /// <summary>
        /// Valor maximo de troco em cartão
        /// </summary>
        public decimal ValorMaximoTrocoCartao => decimal.Zero;

        /// <summary>
        /// Informa se o ambiente que esta emitindo é de Homologação
        /// </summary>
        public bool Homologacao => AppInfo.Configuracao.TipoAmbiente == TipoAmbiente.taHomologacao;

        /// <summary>
        /// Inicia uma venda no equipamento, pode ser do tipo: NFC-e / ECF-PAF / PreVenda / Fiscal / NFC-e-PAF / SAT_SATPAF
        /// </summary>
        /// <param name="venda">Venda a ser iniciada</param>
        /// <param name="cliente">Cliente a ser informado na nota (opcional)</param>
        /// <returns>Retorna uma resposta boleana se iniciou a venda com sucesso</returns>
        public bool IniciarVenda(Venda venda, Cliente cliente = null)
        {
            // The checks run before VendaAtual is replaced, so a failing configuration leaves the
            // previous sale and its payments untouched.
            if (AppInfo.Terminal.NFCeSerie <= 0)
                throw new Exception("O PDV atual não tem uma série de NFC-e configurada!");

            if (string.IsNullOrEmpty(AppInfo.Configuracao.NFCeIDCSC))
                throw new Exception("Preencha o ID do CSC da NFC-e");

            if (string.IsNullOrEmpty(AppInfo.Configuracao.NFCeNumeroCSC))
                throw new Exception("A configuração atual não possui o Numero do CSC configurada. Acesse o cadastro de configurações e preencha os dados da NFC-e em opções avançadas.");

            // Clearing the list keeps payments from an earlier sale out of this note.
            VendaAtual = venda;
            pagamentos.Clear();
            return true;
        }

        /// <summary>
        /// Verifica na legislação a situação tributária para o item
        /// </summary>
        /// <param name="item">Item do venda</param>
        /// <returns></returns>
        public bool VenderItem(VendaItem item)
        {
            // Only validates: the item is not stored. NFCeFinalizarVenda reloads the items from
            // VendaAtual, so an item that fails here must also be kept out of the sale by the
            // caller.
            if (string.IsNullOrEmpty(item.NCM))
                throw new Exception("O produto não tem o NCM informado, este dado é obrigatorio para a emissão da NFC-e!");

            if (string.IsNullOrEmpty(item.CFOP))
                throw new Exception("O produto não tem o CFOP informado, este dado é obrigatorio para a emissão da NFC-e!");

            if (string.IsNullOrEmpty(item.CST))
                throw new Exception("O produto não tem o CSTxx informado, este dado é obrigatorio para a emissão da NFC-e!");

            // Example: "0102" under Simples Nacional becomes "102" and is accepted; "0040" under
            // the normal regime becomes "40". A CST shorter than the cut length makes Substring
            // throw ArgumentOutOfRangeException instead of the message below.
            string cstValidar = item.CST;
            if (AppInfo.Configuracao.CRT == CRT.SimplesNacional)
                cstValidar = item.CST.Substring(item.CST.Length - 3, 3);
            else
                cstValidar = item.CST.Substring(item.CST.Length - 2, 2);

            // Após remover possiveis colunas não numericas
            bool contemCst = cstsCstValidos.Contains(cstValidar);

            // The message shows the untrimmed CST. For example, "060" under the normal regime is
            // trimmed to "60", which is not in the list, so the text reports "060".
            if (!contemCst)
                throw new Exception(string.Format("A situação tributária que esta sendo utilizada no produto é invalida ({0}).", item.CST));

            return true;
        }

        /// <summary>
        /// Subtotaliza a venda que esta em berto
        /// </summary>
        /// <param name="desconto">Desconto da venda</param>
        /// <param name="acrescimo">Acrescimo da venda</param>
        /// <returns>Retorna um valor booleano afirmado que pode finalizar ou não</returns>
        public bool Subtotalizar(decimal desconto = 0, decimal acrescimo = 0)
        {
            return true;
        }

        /// <summary>
        /// Efetua o pagamento em algum nfce em aberto
        /// </summary>
        /// <param name="vendaPag">Pagamento da venda</param>
        /// <returns>Retorna um valor booleano afirmado que permite ou não a venda</returns>
        public bool EfetuarPagamento(VendaPag vendaPag)
        {
            // No check against the sale total and no merging: two calls with the same form produce
            // two detPag entries.
            pagamentos.Add(vendaPag);
            return true;
        }

        /// <summary>
        /// Efetua um pagamento informado só pelo valor e pela forma (o tipo do título: DINHEIRO, CHEQUE, CARTAO...)
        /// </summary>
        public bool EfetuarPagamento(decimal valorPagamento, string codigoFormaPagamento = "")
        {
            // ValorInformado and ValorPago both get the amount, and the note uses only ValorPago
            // and TituloTipo. Example: (50, "DINHEIRO") becomes a cash detPag of 50. With the
            // default empty code, the form stays fpOutro.
            return EfetuarPagamento(new VendaPag { ValorInformado = valorPagamento, ValorPago = valorPagamento, TituloTipo = codigoFormaPagamento });
        }

        /// <summary>
        /// Random.Next excludes its upper bound, so the result lies between 11111111 and 99999998
        /// and always has eight digits. It becomes ide.cNF, which enters the access key, and it is
        /// stored in the Codigo column.
        /// </summary>
        private int GerarCodigoNumerico()
        {
            Random rnd = new Random();
            int randomNumber = rnd.Next(11111111, 99999999);
            return randomNumber;
        }

        /// <summary>
        /// Finaliza e emite algum NFCe, ECF, PreVenda ou SAT que esta em aberto
        /// </summary>
        /// <returns>Retorna um valor booleano validado que finalizou a venda com sucesso</returns>
        public bool FinalizarVenda(string numeroDAV = "", string numeroPV = "")
        {
            // Checks the series and certificate again at emission time. NFCeFinalizarVenda reads
            // the series and relies on AppInfo.ConfigNFe for signing and sending.
            try
            {
                if (AppInfo.Terminal.NFCeSerie == 0)
                    throw new Exception("O PDV atual não tem uma série de NFC-e configurada!");

                if (string.IsNullOrEmpty(AppInfo.Configuracao.NFCeCertificado))
                    throw new Exception("O certificado A1 digital para emissão da NFC-e não esta configurado.");

                // Emission, including a SEFAZ rejection thrown from NFCeFinalizarVenda, runs under
                // a progress message. The catch below passes every exception on to the caller.
                Util.ExecutarComSplash("Enviando NFC-e", () =>
                 {
                     NFCeFinalizarVenda();
                 });

                // Reached only when the emission call returned normally, so after a failure the
                // collected payments are still there for another attempt.
                pagamentos.Clear();

                return true;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Verifica se todas configurações do NFCe estão preenchidas corretamente
        /// </summary>
        /// <returns>Retorna validação afirmando que a configuração esta completa ou não</returns>
        public bool InicializarEquipamento(IFormInicializacao formInicializacao)
        {
            // Results go to formInicializacao as groups of verification steps. Errors are only
            // reported: the method still builds AppInfo.ConfigNFe and returns true, so the caller
            // has to read the form's result.
            formInicializacao.InicioVerificacao("Congifurações");
            // Validação de configurações do emitente da empresa
            var erroValidacao = false;

            if (string.IsNullOrEmpty(AppInfo.Configuracao.NomeFantasia))
            {
                formInicializacao.AdicionarEtapaVerificacao("Nome Fantasia", StatusVerificacaoItemEnum.Erro, "Preencher com a razão social");
                erroValidacao = true;
            }

            if (string.IsNullOrEmpty(AppInfo.Configuracao.RazaoSocial))
            {
                formInicializacao.AdicionarEtapaVerificacao("Razão Social", StatusVerificacaoItemEnum.Erro, "Preencher com o nome fantasia da empresa");
                erroValidacao = true;
            }

            if (string.IsNullOrEmpty(AppInfo.Configuracao.CNPJ))
            {
                formInicializacao.AdicionarEtapaVerificacao("CNPJ", StatusVerificacaoItemEnum.Erro, "Preencher o CNPJ da empresa");
                erroValidacao = true;
            }

            // A success step for the emitter appears only when none of the three checks above
            // failed. The NFC-e and certificate groups below follow the same rule.
            if (!erroValidacao)
                formInicializacao.AdicionarEtapaVerificacao("Emitente", StatusVerificacaoItemEnum.Sucesso, "Todos dados do Emitente estão corretos");

            var erroValidacaoNFCE = false;
            formInicializacao.InicioVerificacao("Congifurações de NFC-e");
            if (string.IsNullOrEmpty(AppInfo.Configuracao.NFCeIDCSC))
            {
                erroValidacaoNFCE = true;
                formInicializacao.AdicionarEtapaVerificacao("Configurações de NFC-e", StatusVerificacaoItemEnum.Erro, "Preencha o ID do CSC da NFC-e");
            }

            if (string.IsNullOrEmpty(AppInfo.Configuracao.NFCeNumeroCSC))
            {
                erroValidacaoNFCE = true;
                formInicializacao.AdicionarEtapaVerificacao("Configurações de NFC-e", StatusVerificacaoItemEnum.Erro, "Preencha o numero do CSC da NFC-e");
            }

            if (!erroValidacaoNFCE)
            {
                formInicializacao.AdicionarEtapaVerificacao("Configurações de NFC-e", StatusVerificacaoItemEnum.Sucesso, "Todos dados do cadastro de NFC-e estão corretos");
            }

            // Verifica certificado A1 NFe
            formInicializacao.InicioVerificacao("Certificado Digital");
            var erroValidacaoCertificado = false;
            // The certificate serial is looked up only when a certificate is configured. An empty
            // result means the lookup found nothing.
            if (string.IsNullOrEmpty(AppInfo.Configuracao.NFCeCertificado))
            {
                erroValidacaoCertificado = true;
                formInicializacao.AdicionarEtapaVerificacao("Certificado Digital da NFC-e", StatusVerificacaoItemEnum.Erro, "O certificado A1 digital para emissão da NFC-e não esta configurado.");
            }
            else if (string.IsNullOrEmpty(Util.RetornarNumeroSerieCertificado(AppInfo.Configuracao.NFCeCertificado)))
            {
                erroValidacaoCertificado = true;
                formInicializacao.AdicionarEtapaVerificacao("Certificado Digital da NFC-e", StatusVerificacaoItemEnum.Erro, "Não foi possivel encontrar o serial do certificado digital");
            }

            if (!erroValidacaoCertificado)
            {
                formInicializacao.AdicionarEtapaVerificacao("Certificado Digital da NFC-e", StatusVerificacaoItemEnum.Sucesso, "Todos dados do certificado digital estão corretos");
            }

            // Verifica pastas de XML
            var pastaSchema = Path.Combine(Application.StartupPath, "Schemas");
            formInicializacao.InicioVerificacao("Diretórios de XML");

            // A missing schema folder is reported, but DiretorioSchemas below is still set to that
            // path.
            if (!Directory.Exists(pastaSchema))
            {
                formInicializacao.AdicionarEtapaVerificacao("Diretorio de Schemas", StatusVerificacaoItemEnum.Erro, "Não foi possivel encontrar o caminho da pasta de schemas do sistema.");
            }
            else
            {
                formInicializacao.AdicionarEtapaVerificacao("Diretorio de Schemas", StatusVerificacaoItemEnum.Sucesso, "Os diretorios foram validados com sucesso.");
            }

            // Configuração de Rede
            AppInfo.ConfigNFe = new NFe.Utils.ConfiguracaoServico
            {
                tpAmb = AppInfo.Configuracao.TipoAmbiente,
                tpEmis = TipoEmissao.teNormal,
                cUF = Util.RetornarEstado(AppInfo.Configuracao.UF),
                VersaoNFeAutorizacao = VersaoServico.Versao400,
                VersaoLayout = NFe.Classes.Servicos.Tipos.VersaoServico.Versao400,
                DefineVersaoServicosAutomaticamente = true,
                ModeloDocumento = ModeloDocumento.NFCe,
                DiretorioSchemas = pastaSchema,
                TimeOut = 30000,
                ProtocoloDeSeguranca = SecurityProtocolType.Tls12
            };

            // The certificate is taken from the Windows certificate store and chosen by the serial
            // that Util.RetornarNumeroSerieCertificado returns, the same lookup the certificate
            // check made.
            AppInfo.ConfigNFe.Certificado.TipoCertificado = TipoCertificado.A1Repositorio;
            AppInfo.ConfigNFe.Certificado.Serial = Util.RetornarNumeroSerieCertificado(AppInfo.Configuracao?.NFCeCertificado);

            // Closes the verification. The result is always true, whatever the steps above
            // reported.
            formInicializacao.ConcluirVerificacao();

            return true;
        }

        /// <summary>
        /// Cancela o item de alguma venda em aberto no NFCe, ECF, PreVenda ou SAT
        /// </summary>
        /// <param name="item">item que deve ser cancelado</param>
        /// <returns>Retorna um valor boleano afirmado que o item foi cancelado</returns>
        public bool CancelarItem(VendaItem item)
        {
            return true;
        }

        /// <summary>
        /// Cancela e fecha a venda
        /// </summary>
        /// <returns>Retorna venda cancelada com sucesso validado</returns>
        public bool CancelarVenda()
        {
            return true;
        }

        /// <summary>
        /// Executa o cancelamento completo da ultima venda emitida
        /// </summary>
        /// <returns>Retorna validação afirmando que foi cancelado com sucesso</returns>
        public bool CancelarUltimaVenda()
        {
            return true;
        }

        /// <summary>
        /// Imprime um relátorio com a ultima venda a prazo emitida
        /// </summary>
        /// <returns>Retorna imressão concluido validado</returns>
        public bool ImprimirVendaPrazo()
        {
            // The layout file comes from the Comum folder next to the executable. The names given
            // to RegisterData are the data sources the layout refers to. The report prints without
            // a print dialog and needs VendaAtual to be set.
            var report = new Report();
            report.Load(Path.Combine(Application.StartupPath, "Comum", "Um_Cupom_Venda_Prazo.frx"));
            report.RegisterData(VendaAtual.CarregarListaPagamentos(), "Pagamentos");
            report.RegisterData(new[] { AppInfo.Configuracao }, "Configuracao");
            report.RegisterData(new[] { VendaAtual }, "Venda");
            report.RegisterData(new[] { AppInfo.Terminal }, "Terminal");
            report.RegisterData(new[] { AppInfo.Usuario }, "Usuario");
            report.PrintSettings.ShowDialog = false;
            report.Print();
            return true;
        }

        /// <summary>
        /// Next number for this series and terminal: the highest stored Numero plus one, or 1 when
        /// none exist. Example: rows numbered 1 to 57 give 58. The number is stored only by the
        /// INSERT at the end of NFCeFinalizarVenda, together with the TerminalID this query filters
        /// on.
        /// </summary>
        private int GetProximoNumNfce(int serieNfce)
        {
            int proxNumNFCe = 0;

            using (var conn = Conexao.Inicializar(AppInfo.Local))
            using (var comm = conn.Connection.CreateCommand())
            {
                comm.CommandText = "SELECT coalesce(max(N.Numero)+1, 1) AS Proximo FROM vendanfce N WHERE N.Serie = @serie and N.TerminalID = @Terminal";
                comm.Parameters.AddWithValue("@serie", serieNfce);
                comm.Parameters.AddWithValue("Terminal", AppInfo.Terminal.ID);
                proxNumNFCe = Convert.ToInt32(comm.ExecuteScalar());
            }
            return proxNumNFCe;
        }

        /// <summary>
        /// ICMS group for the Simples Nacional regime; the caller passes origem 0. Codes 102, 103,
        /// 300 and 400 share the ICMSSN102 class and differ only in CSOSN, 500 and 900 have their
        /// own classes, and any other code returns null.
        /// </summary>
        private ICMSBasico RetornarICMS(int origem, string cst)
        {
            OrigemMercadoria origemMercadoria = (OrigemMercadoria)origem;

            // Após remover possiveis colunas não numericas
            if (AppInfo.Configuracao.CRT == CRT.SimplesNacional)
                cst = cst.Substring(cst.Length - 3, 3);
            else
                cst = cst.Substring(cst.Length - 2, 2);

            if (new[] { "102", "103", "300", "400" }.Contains(cst))
            {
                // The initial value is always replaced, because the guard above only admits the
                // four codes the switch handles.
                var csosn = Csosnicms.Csosn102;
                switch (cst)
                {
                    case "102":
                        csosn = Csosnicms.Csosn102; break;
                    case "103":
                        csosn = Csosnicms.Csosn103; break;
                    case "300":
                        csosn = Csosnicms.Csosn300; break;
                    case "400":
                        csosn = Csosnicms.Csosn400; break;
                }
                return new ICMSSN102 { CSOSN = csosn, orig = origemMercadoria };
            }
            else if (cst == "500")
            {
                return new ICMSSN500 { CSOSN = Csosnicms.Csosn500, orig = origemMercadoria };
            }
            else if (cst == "900")
            {
                return new ICMSSN900 { CSOSN = Csosnicms.Csosn900, orig = origemMercadoria };
            }

            return null;
        }

        /// <summary>
        /// ICMS group for the normal regime; origin is always national. The caller passes zero for
        /// every amount, so ICMS00 and ICMS20 go out with zero rate, base and value. 40 and 41
        /// share ICMS40; a code other than 00, 20, 40, 41 or 90 returns null.
        /// </summary>
        private ICMSBasico RetornarICMSRegimeNormal(string cst, decimal aliquotaIVA = 0, decimal aliquotaICMS = 0, decimal valorICMS = 0)
        {
            // Compared by the last two characters, as VenderItem accepted it. The aliquotaIVA
            // argument goes into the base of calculation (vBC).
            cst = cst.Substring(cst.Length - 2, 2);
            if (cst == "00")
                return new ICMS00
                {
                    CST = NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.Tipos.Csticms.Cst00,
                    modBC = DeterminacaoBaseIcms.DbiValorOperacao,
                    orig = OrigemMercadoria.OmNacional,
                    pICMS = aliquotaICMS,
                    vBC = aliquotaIVA,
                    vICMS = valorICMS
                };
            else if (cst == "20")
                return new ICMS20 { CST = NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.Tipos.Csticms.Cst20, modBC = DeterminacaoBaseIcms.DbiValorOperacao, orig = OrigemMercadoria.OmNacional, pICMS = aliquotaICMS, vBC = aliquotaIVA, vICMS = valorICMS };
            else if (cst == "40" || cst == "41")
                return new ICMS40 { CST = cst == "40" ? NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.Tipos.Csticms.Cst40 : NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.Tipos.Csticms.Cst41, orig = OrigemMercadoria.OmNacional };
            else if (cst == "90")
                return new ICMS90 { CST = NFe.Classes.Informacoes.Detalhe.Tributacao.Estadual.Tipos.Csticms.Cst90, orig = OrigemMercadoria.OmNacional };
            else
                return null;
        }

        private void NFCeFinalizarVenda()
        {
            // Builds the note in layout 4.00. The same version is used for the service
            // configuration and the QR code.
            var nfeEnvio = new NFe.Classes.NFe();
            nfeEnvio.infNFe = new infNFe { versao = NFe.Utils.Conversao.VersaoServicoParaString(VersaoServico.Versao400) };

            #region Dados da Nota

            var ide = nfeEnvio.infNFe.ide = new ide();
            ide.cUF = Util.RetornarEstado(AppInfo.Configuracao.UF);
            // The nature of the operation is fixed text, whatever CFOP the items carry.
            ide.natOp = "Venda de codigo 5102";
            ide.mod = ModeloDocumento.NFCe;
            ide.serie = AppInfo.Terminal.NFCeSerie;
            // The number is read before sending. A rejection thrown below writes no row, so the
            // same number is offered again on the next attempt.
            ide.nNF = GetProximoNumNfce(ide.serie);
            ide.tpNF = TipoNFe.tnSaida;
            ide.cMunFG = AppInfo.Configuracao.CidadeCodigo;
            ide.tpEmis = TipoEmissao.teNormal;
            ide.tpImp = TipoImpressao.tiNFCe;
            ide.cNF = GerarCodigoNumerico().ToString();
            ide.finNFe = FinalidadeNFe.fnNormal;
            ide.verProc = AppInfo.VersaoEXE;
            // Emission time is the local clock at build time. Contingency sets dhCont again later.
            ide.dhEmi = DateTime.Now;
            ide.procEmi = ProcessoEmissao.peAplicativoContribuinte;
            ide.indFinal = ConsumidorFinal.cfConsumidorFinal;
            ide.indPres = PresencaComprador.pcPresencial;
            ide.tpAmb = AppInfo.Configuracao.TipoAmbiente;
            ide.idDest = DestinoOperacao.doInterna;

            #endregion

            #region Emitente

            var emit = nfeEnvio.infNFe.emit = new emit
            {
                CNPJ = Util.LetrasNumeros(AppInfo.Configuracao.CNPJ),
                CRT = AppInfo.Configuracao.CRT,
            };
            emit.IE = AppInfo.Configuracao.IE;

            emit.xFant = Util.Limit(AppInfo.Configuracao.NomeFantasia, 60);
            // In homologation the emitter's name is replaced with the fixed notice, and the real
            // company name is not sent.
            emit.xNome = this.Homologacao ? "NFC-e EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL" : Util.Limit(AppInfo.Configuracao.RazaoSocial, 60);

            emit.enderEmit = new enderEmit
            {
                xLgr = AppInfo.Configuracao.Logradouro,
                nro = AppInfo.Configuracao.Numero,
                cMun = AppInfo.Configuracao.CidadeCodigo,
                xMun = AppInfo.Configuracao.CidadeNome.RemoverAcentuacao(),
                xBairro = AppInfo.Configuracao.Bairro,
                UF = AppInfo.Configuracao.UF,
                CEP = !string.IsNullOrEmpty(AppInfo.Configuracao.CEP) ? AppInfo.Configuracao.CEP : "00000000",
                cPais = 1058,
                xPais = "Brasil"
            };

            #endregion

            // A recipient is added only when a client name exists and is not exactly "CONSUMIDOR"
            // (case-sensitive). Otherwise the note goes out with no dest group.
            if (!string.IsNullOrEmpty(VendaAtual.ClienteNome))
            {
                if (!VendaAtual.ClienteNome.Equals("CONSUMIDOR"))
                {
                    nfeEnvio.infNFe.dest = new dest(VersaoServico.Versao400)
                    {
                        xNome = this.Homologacao ? "NFC-e EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL" : VendaAtual.ClienteNome
                    };

                    // "J" fills only the CNPJ and "F" only the CPF; any other value leaves both
                    // empty. The recipient is always sent as a non-taxpayer.
                    nfeEnvio.infNFe.dest.CNPJ = VendaAtual.ClienteTipoPessoa == "J" ? VendaAtual.ClienteCNPJCPF.RemoverPontuacao() : "";
                    nfeEnvio.infNFe.dest.CPF = VendaAtual.ClienteTipoPessoa == "F" ? VendaAtual.ClienteCNPJCPF.RemoverPontuacao() : "";
                    nfeEnvio.infNFe.dest.indIEDest = indIEDest.NaoContribuinte;

                    // The address is added only when a street is set. An unknown city id leaves
                    // cMun at 0 and xMun null, a missing number becomes "SN", and a missing postal
                    // code is sent as null.
                    if (!string.IsNullOrEmpty(VendaAtual.ClienteEndereco))
                    {
                        var cidadeCliente = Cidade.CarregarCidade(VendaAtual.ClienteCidadeID);

                        long codigoMunicipoEnderDest = 0;
                        if (cidadeCliente != null)
                            codigoMunicipoEnderDest = cidadeCliente.CodigoIBGE;

                        nfeEnvio.infNFe.dest.enderDest = new enderDest
                        {
                            xLgr = VendaAtual.ClienteEndereco.RemoverAcentuacao(),
                            nro = !string.IsNullOrEmpty(VendaAtual.ClienteNumero) ? VendaAtual.ClienteNumero.RemoverAcentuacao() : "SN",
                            xBairro = VendaAtual.ClienteBairro.RemoverAcentuacao(),
                            cMun = codigoMunicipoEnderDest,
                            xMun = cidadeCliente?.Nome,
                            UF = VendaAtual.ClienteUF,
                            CEP = !string.IsNullOrEmpty(VendaAtual.ClienteCEP) ? VendaAtual.ClienteCEP.RemoverAcentuacao() : null,
                            cPais = 1058,
                            xPais = "Brasil"
                        };
                    }
                }
            }

            nfeEnvio.infNFe.transp = new transp { modFrete = ModalidadeFrete.mfSemFrete };

            #region Item

            // Items come from the sale itself, not from VenderItem calls, and they are numbered
            // from 1 in list order.
            var listaItens = VendaAtual.CarregarListaItens();
            int numItem = 1;
            foreach (var itemVenda in listaItens)
            {
                var item = new det();
                item.nItem = numItem;
                // If the CFOP is not a whole number, TryParse leaves cfopConvertido at 0 and that
                // is what is sent. VenderItem checks only that the CFOP is present.
                int.TryParse(itemVenda.CFOP, out int cfopConvertido);

                // Only codes of exactly 13 or 14 characters are sent as barcodes. For example, a
                // 5-character internal code becomes "SEM GTIN" in both cEAN and cEANTrib.
                var codigoBarraItem = !string.IsNullOrEmpty(itemVenda.Codigo) && (itemVenda.Codigo.Length == 13 || itemVenda.Codigo.Length == 14) ? itemVenda.Codigo : "SEM GTIN";

                item.prod = new prod
                {
                    cProd = itemVenda.ProdutoID.ToString(),
                    cEAN = codigoBarraItem,
                    cEANTrib = codigoBarraItem,
                    NCM = !string.IsNullOrEmpty(itemVenda.NCM) ? Util.LetrasNumeros(itemVenda.NCM) : "",
                    CFOP = cfopConvertido,
                    uCom = itemVenda.Unidade,
                    qCom = itemVenda.Quantidade,
                    vUnCom = itemVenda.ValorUnitario,
                    uTrib = itemVenda.Unidade,
                    qTrib = itemVenda.Quantidade,
                    vUnTrib = itemVenda.ValorUnitario,
                    vProd = itemVenda.ValorBruto,
                    vDesc = itemVenda.TotalDesconto,
                    vOutro = itemVenda.TotalAcrescimo,
                    indTot = IndicadorTotal.ValorDoItemCompoeTotalNF
                };
                if (!string.IsNullOrEmpty(itemVenda.CEST))
                {
                    item.prod.CEST = itemVenda.CEST;
                }

                // In homologation only the first item's description is replaced by the notice;
                // later items keep their own.
                if (Homologacao && numItem == 1)
                    item.prod.xProd = "NOTA FISCAL EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL";
                else
                    item.prod.xProd = itemVenda.Descricao?.Trim();

                // The ICMS group follows the emitter's regime, chosen per item from its CST. A
                // code the helper does not map leaves TipoICMS null.
                item.imposto = new imposto
                {
                    ICMS = new ICMS
                    {
                        TipoICMS = emit.CRT == NFe.Classes.Informacoes.Emitente.CRT.SimplesNacional ? RetornarICMS(0, itemVenda.CST) : RetornarICMSRegimeNormal(itemVenda.CST, 0, 0, 0)
                    },
                    vTotTrib = itemVenda.TotalTributos
                };

                // Incremented after use, so the first item is 1 and the homologation notice above
                // lands on it.
                numItem++;
                nfeEnvio.infNFe.det.Add(item);
            }

            #endregion

            // Formas de pagamento
            nfeEnvio.infNFe.pag = new List<pag>();
            // A single pag group holds one detPag per collected payment. An empty payment list
            // leaves it with no detPag.
            var pag = new pag { detPag = new List<detPag>() };
            nfeEnvio.infNFe.pag.Add(pag);

            foreach (var venPag in pagamentos)
            {
                // Every payment starts as fpOutro with its ValorPago. Only the title mapping and
                // the integrated-terminal check below change the form.
                var detPagamento = new detPag
                {
                    tPag = FormaPagamento.fpOutro,
                    vPag = venPag.ValorPago
                };

                // Only these three exact titles are mapped; CHEQUE goes out as store credit. Any
                // other title keeps fpOutro.
                switch (venPag.TituloTipo)
                {
                    case "DINHEIRO":
                        detPagamento.tPag = FormaPagamento.fpDinheiro;
                        break;
                    case "CHEQUE":
                        detPagamento.tPag = FormaPagamento.fpCreditoLoja;
                        break;
                    case "CARTAO":
                        detPagamento.tPag = FormaPagamento.fpCartaoCredito;
                        break;
                }

                // All three conditions must hold: a TEF manager name, an operation type, and a
                // type listed in GerenciadorIntegrado. A TEF payment with any other type keeps the
                // form from its title and gets no card group.
                if (!string.IsNullOrEmpty(venPag.GerenciadorTEF))
                {
                    if (!string.IsNullOrEmpty(venPag.TipoOperacao))
                    {
                        if (GerenciadorIntegrado.Contains(venPag.TipoOperacao))
                        {
                            detPagamento.card = new card
                            {
                                cAut = venPag.CodigoAutorizacao,
                                tpIntegra = TipoIntegracaoPagamento.TipIntegradoAutomacao
                            };

                            if (venPag.TipoOperacao == "Cielo_Lio")
                                detPagamento.tPag = FormaPagamento.fpCartaoCredito;
                            else
                                detPagamento.tPag = FormaPagamento.fpCartaoDebito;
                        }
                    }
                }
                pag.detPag.Add(detPagamento);
            }

            #region Total

            // Totals are sums of the item fields. vNF is the sum of ValorLiquido, not computed
            // here from vProd, vDesc and vOutro. Example: items with gross 10 and 5 and a discount
            // of 1 give vProd 15 and vDesc 1. Payment amounts are not compared with vNF.
            nfeEnvio.infNFe.total = new total
            {
                ICMSTot = new ICMSTot
                {
                    vProd = listaItens.Sum(a => a.ValorBruto),
                    vNF = listaItens.Sum(a => a.ValorLiquido),
                    vDesc = listaItens.Sum(a => a.TotalDesconto),
                    vTotTrib = listaItens.Sum(a => a.TotalTributos),
                    vOutro = listaItens.Sum(a => a.TotalAcrescimo),
                    vICMSDeson = 0,
                    vFCPUFDest = 0,
                    vICMSUFDest = 0,
                    vICMSUFRemet = 0,
                    vFCP = 0,
                    vFCPST = 0,
                    vFCPSTRet = 0,
                    vIPIDevol = 0
                }
            };
            #endregion


            // Assinatura do XML
            nfeEnvio.Assina(AppInfo.ConfigNFe);

            //Gera informações de QrCode
            nfeEnvio.infNFeSupl = new infNFeSupl
            {
                urlChave = ExtinfNFeSupl.ObterUrl(nfeEnvio.infNFeSupl, AppInfo.ConfigNFe.tpAmb, nfeEnvio.infNFe.ide.cUF, TipoUrlConsultaPublica.UrlQrCode, VersaoServico.Versao400, VersaoQrCode.QrCodeVersao2),
                qrCode = ExtinfNFeSupl.ObterUrlQrCode(nfeEnvio.infNFeSupl, nfeEnvio, VersaoQrCode.QrCodeVersao2, AppInfo.Configuracao.NFCeIDCSC, AppInfo.Configuracao.NFCeNumeroCSC)
            };

            // The sale ID is also the batch id of the synchronous request.
            var svc = new ServicosNFe(AppInfo.ConfigNFe);
            RetornoNFeAutorizacao retorno = null;
            // -1 means no answer: it survives a null return, and the catch sets it after an
            // exception. Any code other than 100 sends the note to contingency below.
            int codigoStatus = -1;
            string statusRetorno = string.Empty;
            infProt protocoloNFe = null;
            string chaveNFe = string.Empty;

            try
            {
                retorno = svc.NFeAutorizacao(VendaAtual.ID, IndicadorSincronizacao.Sincrono, new List<NFe.Classes.NFe>() { nfeEnvio }, false);
                // With a protocol, the status, protocol and key are those of the note itself.
                // Without one, only the batch-level status and reason are kept, and the key stays
                // empty until contingency fills it.
                if (retorno?.Retorno?.protNFe != null)
                {
                    codigoStatus = retorno.Retorno.protNFe.infProt.cStat;
                    statusRetorno = retorno.Retorno.protNFe.infProt.xMotivo;
                    protocoloNFe = retorno.Retorno.protNFe.infProt;
                    chaveNFe = retorno.Retorno.protNFe.infProt.chNFe;

                }
                else if (retorno?.Retorno != null)
                {
                    codigoStatus = retorno.Retorno.cStat;
                    statusRetorno = retorno.Retorno.xMotivo;
                }
            }
            catch (Exception ex)
            {
                // On failure the key is recovered from the signed Id. Example: a 47-character Id
                // loses its first three characters and keeps the 44 that follow.
                codigoStatus = -1;
                statusRetorno = ex.Message;
                if (nfeEnvio.infNFe.Id.Length == 47)
                    chaveNFe = nfeEnvio.infNFe.Id.Substring(3, 44);
            }

            // A note the SEFAZ rejects (cStat 200 and above) is not valid in contingency either:
            // the sale is not finished, and the operator sees the reason.
            if (codigoStatus >= 200)
                throw new Exception(statusRetorno);

            string statusNfce = "";
            // Any other code than 100 (no answer, or the service not processing) leads to
            // offline contingency.
            if (codigoStatus != 100)
            {
                // The half-second sleep only keeps the contingency message on screen.
                Util.ExecutarComSplash("Ocorreu algum erro em emitir a NFC-e, salvando em modo de contingencia...", () =>
                {
                    Thread.Sleep(500);
                });

                // The SEFAZ or exception text is shown to the operator only when ExibirRetornoNFCe
                // is on; it is stored either way.
                if (AppInfo.Configuracao.ExibirRetornoNFCe)
                    Util.Mensagem(statusRetorno);
            }

            var xml = string.Empty;
            NFe.Classes.nfeProc nfeProcessado = null;
            // The processed document joins the signed note and its protocol. If the 100 came from
            // the batch status with no protocol, xml stays empty.
            if (codigoStatus == 100)
            {
                statusNfce = "Autorizada";
                nfeProcessado = new NFe.Classes.nfeProc() { NFe = nfeEnvio, protNFe = retorno.Retorno.protNFe, versao = retorno.Retorno.versao };
                if (nfeProcessado.protNFe != null)
                    xml = FuncoesXml.ClasseParaXmlString(nfeProcessado);
            }
            else
            {
                statusNfce = "Gerada em Contigencia";
                // tpEmis is part of the access key: the note is signed again and its QR code rebuilt.
                nfeEnvio.infNFe.ide.tpEmis = TipoEmissao.teOffLine;
                nfeEnvio.infNFe.ide.xJust = "SEM CONEXAO COM SERVIDORES SEFAZ";
                nfeEnvio.infNFe.ide.dhCont = DateTime.Now;
                nfeEnvio.Assina(AppInfo.ConfigNFe);
                nfeEnvio.infNFeSupl.qrCode = ExtinfNFeSupl.ObterUrlQrCode(nfeEnvio.infNFeSupl, nfeEnvio, VersaoQrCode.QrCodeVersao2, AppInfo.Configuracao.NFCeIDCSC, AppInfo.Configuracao.NFCeNumeroCSC);
                // Keeps everything after the three-character prefix of the new Id, so the stored
                // key matches the contingency signature and not the first one.
                chaveNFe = nfeEnvio.infNFe.Id.Substring(3);
                xml = nfeEnvio.ObterXmlString();
            }

            try
            {
                // The DANFE uses the processed document when there is one, otherwise the
                // contingency note. A printing error is only shown, and the row below is still
                // written.
                DanfeFrNfce danfeNFCe = null;
                if (nfeProcessado != null)
                    danfeNFCe = new DanfeFrNfce(nfeProcessado, AppInfo.ConfigDANFe, AppInfo.Configuracao.NFCeIDCSC, AppInfo.Configuracao.NFCeNumeroCSC, "");
                else
                    danfeNFCe = new DanfeFrNfce(nfeEnvio, AppInfo.ConfigDANFe, AppInfo.Configuracao.NFCeIDCSC, AppInfo.Configuracao.NFCeNumeroCSC);

                danfeNFCe.Imprimir(false);
            }
            catch (Exception ex)
            {
                var retornoErro = XtraMessageBox.Show($"Ocorreu algum erro ao tentar imprimir o NFCe, verifique se a impressora esta ligada ou driver esta instalado. {ex.Message}", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

            // Both statements run in one command. The UPDATE sets TerminalID on the row just
            // inserted through LAST_INSERT_ID, which is what lets GetProximoNumNfce count this
            // note for the terminal.
            using (var conn = Conexao.Inicializar(AppInfo.Local))
            {
                using (var comm = conn.Connection.CreateCommand())
                {
                    comm.CommandText = "" +
                        "INSERT INTO vendanfce (VendaID, Numero, Serie, NumeroProtocolo, RecebidoEm, ChaveAcesso, MensagemSefaz, Xml, Status, Codigo) " +
                        "VALUES(@vendaID, @numero, @serie, @numeroProtocolo, @recebidoEm, @chaveAcesso, @mensagemSefaz, @xml, @statusNFCe, @codigoNFCe);"
                    ;

                    comm.Parameters.AddWithValue("@vendaID", VendaAtual.ID);
                    comm.Parameters.AddWithValue("@numero", ide.nNF);
                    comm.Parameters.AddWithValue("@serie", ide.serie);
                    // In contingency there is no protocol, so protocol number and reception time
                    // are written as null.
                    comm.Parameters.AddWithValue("@numeroProtocolo", protocoloNFe?.nProt);
                    comm.Parameters.AddWithValue("@recebidoEm", protocoloNFe?.dhRecbto);
                    comm.Parameters.AddWithValue("@chaveAcesso", chaveNFe);
                    comm.Parameters.AddWithValue("@mensagemSefaz", statusRetorno);
                    comm.Parameters.AddWithValue("@xml", xml);
                    comm.Parameters.AddWithValue("@statusNFCe", statusNfce);
                    comm.Parameters.AddWithValue("@codigoNFCe", ide.cNF);
                    comm.CommandText += "UPDATE vendanfce SET TerminalID = @terminal WHERE ID = LAST_INSERT_ID();";
                    comm.Parameters.AddWithValue("@terminal", AppInfo.Terminal.ID);
                    comm.ExecuteNonQuery();
                    // Returning inside both using blocks still disposes the command and the
                    // connection.
                    return;
                }
            }
        }
    }
}
