/*
 * Drives a fiscal coupon printer through the ACBr ECF component to issue a sale.
 * InicializarEquipamento checks the printer settings, activates the device and loads its payment
 * forms. A sale then runs IniciarVenda, VenderItem for each item, EfetuarPagamento for each
 * payment and FinalizarVenda. The device object is a static field shared by all instances, while
 * the payment forms are kept per instance. Most operations throw when the device was not started,
 * and members this printer path does not offer throw NotSupportedException.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using PDV.Interfaces;
using PDV.Modelos;
using ACBrFramework;
using ACBrFramework.ECF;
using System.Windows.Forms;
using MetroFramework;

namespace PDV.Emissor
{
    public class EmissorECF : IEmissor
    {
        /// <summary>
        /// Shared by every instance. It stays null until InicializarEquipamento activates the
        /// printer, and it is set back to null if activation or loading the payment forms fails;
        /// the guards in the other methods rely on that null.
        /// </summary>
        private static ACBrECF ecfAciona;
        /// <summary>
        /// Payment forms read from the printer and appended by InicializarEquipamento. Running it
        /// again on the same instance appends the forms a second time, and a new instance starts
        /// with an empty list even though it sees the shared device.
        /// </summary>
        private List<FormaPagamento> listaFormasPagamento = new List<FormaPagamento>();


        /// <summary>
        /// Reading either of these properties throws.
        /// </summary>
        public bool PermitirTrocoCartao => throw new NotSupportedException();

        public decimal ValorMaximoTrocoCartao => throw new NotSupportedException();

        public bool CancelarItem(VendaItem item)
        {
            if (ecfAciona == null)
            {
                throw new Exception("Necessario inicialiar emissor de cupom fiscal!");
            }
            ecfAciona.CancelaItemVendido(item.Sequencia);
            return true;
        }

        public bool CancelarUltimaVenda()
        {
            throw new NotSupportedException();
        }

        public bool CancelarVenda()
        {
            if (ecfAciona == null)
            {
                throw new Exception("Necessario inicialiar emissor de cupom fiscal!");
            }
            ecfAciona.CancelaCupom();
            return true;
        }

        public bool EfetuarPagamento(decimal valorPagamento, string codigoFormaPagamento = "")
        {
            throw new NotSupportedException();
        }

        public bool EfetuarPagamento(VendaPag vendaPag)
        {
            // ecfAciona is used here without a null check, so InicializarEquipamento must have
            // succeeded first. While the coupon is still in the Venda state it is subtotalled
            // before the payment is registered.
            if (ecfAciona.Estado == EstadoECF.Venda)
            {
                ecfAciona.SubtotalizaCupom();
            }           
            // Matches on an exact Descricao equal to vendaPag.TituloTipo. Take(1) keeps
            // SingleOrDefault from throwing when a description appears twice, as it does after a
            // repeated initialization. For example, TituloTipo "Dinheiro" pays with the Indice of
            // the form described as "Dinheiro".
            var formaPgto = listaFormasPagamento.Where(t => t.Descricao == vendaPag.TituloTipo).Take(1).SingleOrDefault();
            if (formaPgto == null)
            {
                throw new Exception("Forma de pagamento não encontrada!");
            }
            ecfAciona.EfetuaPagamento(formaPgto.Indice, vendaPag.ValorPago);
            return true;
        }

        public bool FinalizarVenda(string numeroDAV = "", string numeroPV = "")
        {
            if (ecfAciona == null)
            {
                throw new Exception("Necessario inicialiar emissor de cupom fiscal!");
            }
            ecfAciona.FechaCupom();
            return true;
        }

        public bool ImprimirVendaPrazo()
        {
            throw new NotSupportedException();
        }

        public bool InicializarEquipamento(IFormInicializacao formInicializacao)
        {
            bool temErro = false;
            formInicializacao.InicioVerificacao("Verificando ECF na configuração");
            // If the configured text does not parse, modeloECF keeps the enum's default value;
            // only ModeloECF.Nenhum is rejected below.
            Enum.TryParse<ModeloECF>(AppInfo.Configuracao.ImpressoraModelo, out ModeloECF modeloECF);
            // None of the three checks returns early, so every missing setting is reported before
            // the method gives up.
            if (modeloECF == ModeloECF.Nenhum)
            {
                formInicializacao.AdicionarEtapaVerificacao("ECF: Modelo da impressora", StatusVerificacaoItemEnum.Erro, "Não configurada no arquivo de configuração!");
                temErro = true;
            }
            if (string.IsNullOrEmpty(AppInfo.Configuracao.ImpressoraPorta))
            {
                formInicializacao.AdicionarEtapaVerificacao("ECF: Porta Impressora Fiscal", StatusVerificacaoItemEnum.Erro, "Não configurada no arquivo de configuração!");
                temErro = true;
            }
            if (AppInfo.Configuracao.ImpressoraVelocidade <= 0)
            {
                formInicializacao.AdicionarEtapaVerificacao("ECF: Velocidade da Impressora Fiscal", StatusVerificacaoItemEnum.Erro, "Não configurada no arquivo de configuração!");
                temErro = true;
            }


            if (!temErro)
            {
                formInicializacao.AdicionarEtapaVerificacao($"ECF: Modelo({modeloECF}) Porta({AppInfo.Configuracao.ImpressoraPorta}) Velocidade({AppInfo.Configuracao.ImpressoraVelocidade})", StatusVerificacaoItemEnum.Sucesso, "Verificado!");
                formInicializacao.InicioVerificacao("Iniciando o equipamento!");

                try
                {
                    // A new device is created on each call and stored in the static field, so all
                    // instances use it from here on.
                    ecfAciona = new ACBrECF();
                    ecfAciona.Modelo = modeloECF;
                    ecfAciona.Device.Porta = AppInfo.Configuracao.ImpressoraPorta;
                    ecfAciona.Device.Baud = AppInfo.Configuracao.ImpressoraVelocidade;
                    ecfAciona.Ativar();

                    formInicializacao.AdicionarEtapaVerificacao("ECF: Equipamento Iniciado", StatusVerificacaoItemEnum.Sucesso, "OK");

                    formInicializacao.InicioVerificacao("Obtendo Forma de Pagamento!");

                    ecfAciona.CarregaFormasPagamento();
                    if (ecfAciona.FormasPagamento != null)
                    {
                        listaFormasPagamento.AddRange(ecfAciona.FormasPagamento);
                    }
                }
                catch (Exception ex)
                {
                    // Any failure during activation or form loading clears the shared device, so
                    // later calls hit the initialization guard instead of using a half-started
                    // printer.
                    temErro = true;
                    ecfAciona = null;
                    formInicializacao.AdicionarEtapaVerificacao("ECF: Equipamento Iniciado", StatusVerificacaoItemEnum.Erro, 
                        $"Não foi possivel inicializar a impressors ({ex.Message})");
                }
            }

            // Reached on both paths, so the form always closes its verification. The result is
            // true only when no step failed.
            formInicializacao.ConcluirVerificacao();
            return !temErro;
        }

        public bool IniciarVenda(Venda venda, Cliente cliente = null)
        {
            if (ecfAciona == null)
            {
                throw new Exception("Necessario inicialiar emissor de cupom fiscal!");
            }
            // A coupon still open in the Venda state is cancelled before a new one is opened.
            if (ecfAciona.Estado == EstadoECF.Venda)
            {
                ecfAciona.CancelaCupom();
            }
            ecfAciona.AbreCupom();
            return true;
        }

        public bool Subtotalizar(decimal desconto = 0, decimal acrescimo = 0)
        {
            throw new NotSupportedException();
        }

        public bool VenderItem(VendaItem item)
        {
            if (ecfAciona == null)
            {
                throw new Exception("Necessario inicialiar emissor de cupom fiscal!");
            }
            // An item without an ECF tax rate code is refused before anything is sent to the
            // printer.
            if(string.IsNullOrEmpty(item.AliquotaECF))
            {
                throw new Exception("Não foi possivel vender item! Esse item está sem aliquota de icms válida");
            }
            ecfAciona.VendeItem(item.Codigo, item.Descricao, item.AliquotaECF, item.Quantidade, item.ValorUnitario, item.ValorDesconto, item.Unidade);
            return true;
        }
    }
}
