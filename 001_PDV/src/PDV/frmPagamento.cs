/*
 * Runs the payment screen for one sale. The cashier types a payment-type code and an amount. Each
 * payment is written to the local MySQL database, together with the sale's new paid total, in one
 * transaction, and is then kept in `pagamentos` and shown as a grid row. AdicionarPagamento and
 * EstornarPagamentos keep three values in step: `vendaAtual.ValorPago`, `valorRestante` and
 * `valorInformadoTotal`. AtualizarTotais redraws the labels from them. When nothing remains to
 * pay, FinalizarPagamento hands the payments to `AppInfo.Emissor`, spreads any sale-level discount
 * or increase over the items, finishes the sale, confirms TEF transactions and, when offline,
 * queues a sync job.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using PDV.Modelos;
using PDV.GerenciadorTEF;
using MySql.Data.MySqlClient;
using Hangfire;
using MetroFramework.Controls;
using DevExpress.XtraEditors;

namespace PDV
{

	public class frmPagamento : Form
	{
		/// <summary>
		/// Sale received in the constructor; its ValorPago is changed in memory alongside each
		/// database update, so it must stay in step with the stored row.
		/// </summary>
		private Venda vendaAtual;

		/// <summary>
		/// Amount still owed. AtualizarTotais sets it to ValorLiquido minus ValorPago and
		/// AdicionarPagamento lowers it by each capped payment; at zero or below the sale is
		/// finished.
		/// </summary>
		private decimal valorRestante;

		/// <summary>
		/// Sum of the amounts the cashier typed, which can exceed what was actually applied;
		/// AtualizarTotais compares it with ValorLiquido to show change.
		/// </summary>
		private decimal valorInformadoTotal;

		/// <summary>
		/// Set at the end of FinalizarPagamento; from then on Enter or Escape closes the form with
		/// OK.
		/// </summary>
		private bool vendaFinalizada;

		/// <summary>
		/// Plan chosen in ProcessarCodigoTitulo for the instalment payment type; AdicionarPagamento
		/// refuses that type while this is null.
		/// </summary>
		private PlanoPagamento planoSelecionado;

		private IContainer components;

		private PanelControl pnlRodape;

		private Label lblValorRestante;

		private Label lblTituloRestante;

		private ButtonEdit txtDescricaoTitulo;

		private ButtonEdit txtValor;

		private Label lblTitulo;

		private Label lblValor;

		private ButtonEdit txtCodigoTitulo;

		private Panel pnlPagamentos;

		private MetroGrid gridPagamentos;

		private Label lblStatus;

		private Label lblCliente;

		private PanelControl pnlCabecalho;

		private Panel pnlCliente;

		private DataGridViewTextBoxColumn colDescricao;

		private DataGridViewTextBoxColumn colValor;

		private Panel pnlFormas;

		private Label lblFormas;

		private ListBox lstFormasPagamento;

		private Panel pnlResumo;

		private Label lblResumo;

		private Label lblValorAcrescimo;

		private Label lblAcrescimo;

		private Label lblValorBruto;

		private Label lblBruto;

		private Label lblValorDesconto;

		private Label lblDesconto;

		private Label lblValorLiquido;

		private Label lblLiquido;

		private Label lblInstrucaoSaida;

		private MetroButton btnDescontoAcrescimo;

		/// <summary>
		/// Payments recorded so far, in the order they were added; list position matches grid row
		/// index, which the negative-code undo in ProcessarCodigoTitulo relies on.
		/// </summary>
		private List<VendaPag> pagamentos = new List<VendaPag>();

		/// <summary>
		/// InitializeComponent must run first because AtualizarTotais and AtualizarCliente write to
		/// the labels it creates.
		/// </summary>
		public frmPagamento(Venda venda)
		{
			InitializeComponent();
			vendaAtual = venda;
			AtualizarTotais();
			AtualizarCliente();
		}

		/// <summary>
		/// Clears the description and marks the code box as modified, so the next Enter in it is
		/// processed again even with the same code; used after a declined TEF authorization.
		/// </summary>
		private void ReiniciarEntrada()
		{
			txtDescricaoTitulo.ResetText();
			txtCodigoTitulo.IsModified = true;
			bool enabled = txtCodigoTitulo.Focus();
			txtCodigoTitulo.SelectAll();
		}

		private void AtualizarCliente()
		{
			// A ClienteID of 0 means no customer is attached, so the first caption is shown;
			// otherwise the customer name is appended to the second.
			if (vendaAtual.ClienteID == 0)
			{
				lblCliente.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11004);
			}
			else
			{
				lblCliente.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11055) + vendaAtual.ClienteNome;
			}
			// DoEvents repaints the label at once, since this is called while other dialogs are
			// being opened and closed.
			Application.DoEvents();
		}

		private void AtualizarTotais()
		{
			// Example: ValorLiquido 100 and ValorPago 30 give 70 remaining, which is also
			// pre-filled in the value box below; at zero or less the box is left as it is.
			valorRestante = vendaAtual.ValorLiquido - vendaAtual.ValorPago;
			lblValorBruto.Text = vendaAtual.ValorBruto.ToString(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(4551));
			lblValorLiquido.Text = vendaAtual.ValorLiquido.ToString(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(4551));
			lblValorDesconto.Text = vendaAtual.ValorDesconto.ToString(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(4551));
			lblValorAcrescimo.Text = vendaAtual.ValorAcrescimo.ToString(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(4551));
			if (valorRestante > 0m)
			{
				txtValor.Text = valorRestante.ToString(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(4551));
			}
			// Uses the typed total, not the paid total, so overpayment shows as change:
			// ValorLiquido 100 with 120 typed gives -20, and the else branch displays 20 under the
			// second caption.
			decimal diferenca = vendaAtual.ValorLiquido - valorInformadoTotal;
			if (diferenca > 0m)
			{
				lblTituloRestante.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11074);
				lblValorRestante.Text = valorRestante.ToString(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(4551));
			}
			else
			{
				lblTituloRestante.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11103);
				lblValorRestante.Text = (diferenca * -1m).ToString(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(4551));
			}
		}

		/// <summary>
		/// Called once nothing remains to pay. It locks the entry controls and hides the discount
		/// button, which also disables F1, before it reports the payments and closes out the sale.
		/// </summary>
		private void FinalizarPagamento()
		{
			txtCodigoTitulo.Enabled = false;
			txtValor.Enabled = false;
			txtDescricaoTitulo.Enabled = false;
			btnDescontoAcrescimo.Visible = false;
			foreach (VendaPag pagamento in pagamentos)
			{
				// Every recorded payment is passed to the emitter before FinalizarVenda is called
				// below.
				AppInfo.Emissor.EfetuarPagamento(pagamento);
			}
			if (vendaAtual.ValorDesconto > 0m || vendaAtual.ValorAcrescimo > 0m)
			{
				foreach (PDV.Modelos.VendaItem item in vendaAtual.CarregarListaItens())
				{
					// Each item's share of the sale is its ValorLiquido over the sale's
					// ValorBruto. Example: item 25 of bruto 100 is 25%, so a sale discount of 10
					// gives DescontoVenda Util.Valor(2.5). A sale ValorBruto of zero would throw
					// DivideByZeroException here.
					decimal percentual = item.ValorLiquido * 100m / vendaAtual.ValorBruto;
					if (vendaAtual.ValorDesconto > 0m)
					{
						item.DescontoVenda = Util.Valor(vendaAtual.ValorDesconto * percentual / 100m);
					}
					if (vendaAtual.ValorAcrescimo > 0m)
					{
						item.AcrescimoVenda = Util.Valor(vendaAtual.ValorAcrescimo * percentual / 100m);
					}
					// The item's liquid value is rebuilt from its own totals, then stored by item
					// ID on a separate connection opened for each item.
					item.ValorLiquido = item.ValorBruto - item.TotalDesconto + item.TotalAcrescimo;
					using (Conexao conexao = Conexao.Inicializar(AppInfo.Local))
					{
						using (MySqlCommand mySqlCommand = conexao.Connection.CreateCommand())
						{
							mySqlCommand.CommandText = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11114);
							mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11382), item.DescontoVenda);
							mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11399), item.AcrescimoVenda);
							mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(2141), item.ValorLiquido);
							mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11418), item.ID);
							mySqlCommand.ExecuteNonQuery();
						}
					}
				}
			}
			bool flag = AppInfo.Emissor.FinalizarVenda();
			// TEF authorizations still pending are confirmed only after the sale has been
			// finished, under a splash screen.
			if (PDV.GerenciadorTEF.TEF.AutorizacoesPendentes)
			{
				Util.ExecutarComSplash(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11431), PDV.GerenciadorTEF.TEF.ConfirmarTransacoes);
			}
			// When any payment has the instalment type, the credit-sale receipt is printed as
			// well.
			if (pagamentos.Count((VendaPag pagamento) => pagamento.TituloTipo == A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13449)) > 0)
			{
				AppInfo.Emissor.ImprimirVendaPrazo();
			}
			txtCodigoTitulo.Enabled = false;
			lblStatus.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11482);
			// From here on frmPagamento_KeyDown closes the form with OK on Enter or Escape.
			vendaFinalizada = true;
			lblInstrucaoSaida.Visible = true;
			// Runs one more statement on the local database, keyed by the sale ID.
			using (Conexao conexao2 = Conexao.Inicializar(AppInfo.Local))
			{
				using (MySqlCommand mySqlCommand2 = conexao2.Connection.CreateCommand())
				{
					mySqlCommand2.CommandText = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11515);
					mySqlCommand2.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11636), vendaAtual.ID);
					mySqlCommand2.ExecuteNonQuery();
				}
			}
			if (AppInfo.ModoTrabalho == ModoTrabalho.Offline)
			{
				// Hangfire records the job's arguments when it is enqueued, so the sale ID is
				// fixed at this point.
				string id = BackgroundJob.Enqueue(() => Sincronizacao.SincronizarVenda(vendaAtual.ID, true));
			}
		}

		/// <summary>
		/// Undoes the given payments in one local transaction: one statement built from their IDs,
		/// then one that takes their summed ValorPago off the sale row. In-memory state is changed
		/// only after Commit. On any failure the transaction is rolled back and the exception
		/// rethrown, leaving the list and counters untouched. Grid rows are not removed here;
		/// callers do that.
		/// </summary>
		private void EstornarPagamentos(List<VendaPag> listaPagamentos)
		{
			using (Conexao conexao = Conexao.Inicializar(AppInfo.Local))
			{
				MySqlTransaction mySqlTransaction = conexao.Connection.BeginTransaction();
				// The sale is reduced by what was applied (ValorPago), while valorInformadoTotal
				// below is reduced by what was typed, mirroring how AdicionarPagamento added them.
				decimal totalEstornado = listaPagamentos.Sum((VendaPag pagamento) => pagamento.ValorPago);
				try
				{
					using (MySqlCommand mySqlCommand = conexao.Connection.CreateCommand())
					{
						// The IDs are joined into the command text itself rather than passed as
						// parameters.
						mySqlCommand.CommandText = string.Format(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11656), string.Join(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11653), from pagamento in listaPagamentos
						select pagamento.ID));
						mySqlCommand.ExecuteNonQuery();
					}
					using (MySqlCommand mySqlCommand2 = conexao.Connection.CreateCommand())
					{
						mySqlCommand2.CommandText = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11743);
						mySqlCommand2.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11901), totalEstornado);
						mySqlCommand2.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11636), vendaAtual.ID);
						mySqlCommand2.ExecuteNonQuery();
					}
					mySqlTransaction.Commit();
					foreach (PDV.Modelos.VendaPag vp in listaPagamentos)
					{
						// Matching is by ID, so the argument may be a copy of `pagamentos`, as in
						// the Escape path, without being changed while it is iterated.
						pagamentos.Remove(pagamentos.SingleOrDefault((VendaPag pagamento) => pagamento.ID == vp.ID));
						valorInformadoTotal -= vp.ValorInformado;
					}
					vendaAtual.ValorPago -= totalEstornado;
					AtualizarTotais();
				}
				catch (Exception ex)
				{
					mySqlTransaction.Rollback();
					throw ex;
				}
			}
		}

		private void EstornarPagamento(VendaPag vendaPag)
		{
			EstornarPagamentos(new VendaPag[1] { vendaPag }.ToList());
		}

		/// <summary>
		/// Inserts one payment row on the caller's connection, inside the caller's transaction, and
		/// returns the new row's auto-increment ID cast to int. The TEF fields default to empty
		/// strings, but callers pass null through `?.` when there is no authorization.
		/// </summary>
		private int InserirPagamento(Conexao conexao, int tituloID, DateTime dataVencimento, decimal valorInformado, decimal valorPago, string gerenciadorTEF = "", string administradora = "", string rede = "", string tipoOperacao = "", string codigoAutorizacao = "", string nsu = "")
		{
			using (MySqlCommand mySqlCommand = conexao.Connection.CreateCommand())
			{
				mySqlCommand.CommandText = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11920);
				mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11636), vendaAtual.ID);
				mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13164), tituloID);
				mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13183), dataVencimento);
				mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13214), valorInformado);
				mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13245), valorPago);
				mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13266), gerenciadorTEF);
				mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13297), rede);
				mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13306), administradora);
				mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13335), tipoOperacao);
				mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13362), codigoAutorizacao);
				mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13399), nsu);
				mySqlCommand.ExecuteNonQuery();
				return (int)mySqlCommand.LastInsertedId;
			}
		}

		/// <summary>
		/// Records one payment in one of two modes. In the first, vendaPag is null and the code and
		/// value boxes are used. In the second, an instalment built by frmDadosParcelamento is
		/// passed in. Steps run in order: resolve the payment type, validate, cap the amount at
		/// what remains, get TEF authorization before any database write, then insert and update
		/// the sale in one transaction. After that it updates the list and grid, refreshes the
		/// totals and finishes the sale when nothing remains.
		/// </summary>
		private void AdicionarPagamento(PlanoPagamento planoPagamento = null, VendaPag vendaPag = null)
		{
			try
			{
				if (string.IsNullOrEmpty(txtCodigoTitulo.Text) && vendaPag == null)
				{
					return;
				}
				int codigo = 0;
				PDV.Modelos.Titulo titulo = null;
				// The code box takes precedence. During the instalment loop the first call still
				// finds the typed code here; the box is cleared afterwards, so later instalments
				// pass their TituloID to the same lookup.
				if (!string.IsNullOrEmpty(txtCodigoTitulo.Text))
				{
					// Text that does not parse leaves codigo at 0.
					int.TryParse(txtCodigoTitulo.Text, out codigo);
					titulo = PDV.Modelos.Titulo.CarregarTituloPorCodigo(codigo);
				}
				else if (vendaPag != null)
				{
					titulo = PDV.Modelos.Titulo.CarregarTituloPorCodigo(vendaPag.TituloID);
				}
				if (titulo == null)
				{
					DialogResult dialogResult = XtraMessageBox.Show(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13406), A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(973), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					return;
				}
				// The instalment type needs planoSelecionado, which only ProcessarCodigoTitulo
				// sets.
				if (titulo.TipoTitulo == A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13449) && this.planoSelecionado == null)
				{
					DialogResult dialogResult2 = XtraMessageBox.Show(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13468), A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(973), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
					return;
				}
				decimal valorInformado = default(decimal);
				decimal valorPago = default(decimal);
				if (vendaPag != null)
				{
					valorInformado = vendaPag.ValorInformado;
				}
				else
				{
					decimal.TryParse(txtValor.Text, out valorInformado);
				}
				// The applied amount never exceeds what remains. Example: 50 remaining and 80
				// typed gives valorPago 50 and valorInformado 80, and the extra 30 later shows as
				// change.
				if (valorRestante >= valorInformado)
				{
					valorPago = valorInformado;
				}
				else
				{
					valorPago = valorRestante;
				}
				DadosAutorizacao dadosAutorizacao = null;
				// Payment types with a TEF manager other than the excluded value are authorized
				// through CRT for the capped amount. A declined authorization resets the entry and
				// records nothing.
				if (!string.IsNullOrEmpty(titulo.GerenciadorTEF) && titulo.GerenciadorTEF != A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13618))
				{
					if (PDV.GerenciadorTEF.TEF.Venda == null)
					{
						PDV.GerenciadorTEF.TEF.Venda = vendaAtual;
					}
					dadosAutorizacao = PDV.GerenciadorTEF.TEF.CRT(valorPago);
					if (!dadosAutorizacao.Autorizado)
					{
						ReiniciarEntrada();
						return;
					}
				}
				using (Conexao conexao = Conexao.Inicializar(AppInfo.Local))
				{
					MySqlTransaction mySqlTransaction = conexao.Connection.BeginTransaction();
					try
					{
						int pagamentoID = 0;
						// In instalment mode the row is written from the instalment's own fields.
						// Otherwise it uses the payment type, today's date, the typed and capped
						// amounts and any authorization data.
						pagamentoID = ((vendaPag != null) ? InserirPagamento(conexao, vendaPag.TituloID, vendaPag.DataVencimento, vendaPag.ValorInformado, vendaPag.ValorPago, vendaPag.GerenciadorTEF, vendaPag.Administradora, vendaPag.Rede, vendaPag.TipoOperacao, vendaPag.CodigoAutorizacao, vendaPag.NSU) : InserirPagamento(conexao, titulo.ID, DateTime.Today, valorInformado, valorPago, titulo.GerenciadorTEF, dadosAutorizacao?.Administradora, dadosAutorizacao?.Rede, dadosAutorizacao?.TipoOperacao, dadosAutorizacao?.CodigoAutorizacao, dadosAutorizacao?.NSU));
						vendaAtual.ValorPago += valorPago;
						valorRestante -= valorPago;
						valorInformadoTotal += valorInformado;
						// The sale row receives the new in-memory ValorPago inside the same
						// transaction as the insert.
						using (MySqlCommand mySqlCommand = conexao.Connection.CreateCommand())
						{
							mySqlCommand.CommandText = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13631);
							mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13245), vendaAtual.ValorPago);
							mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11636), vendaAtual.ID);
							mySqlCommand.ExecuteNonQuery();
						}
						mySqlTransaction.Commit();
						// New entries get Sequencia equal to their position, counting from 1; an
						// instalment object is reused with its new database ID.
						if (vendaPag == null)
						{
							pagamentos.Add(new PDV.Modelos.VendaPag
							{
								ID = pagamentoID,
								TituloID = titulo.ID,
								Sequencia = (pagamentos.Count() + 1),
								TituloTipo = titulo.TipoTitulo,
								ValorInformado = valorInformado,
								ValorPago = valorPago,
								DataVencimento = DateTime.Today,
								VendaID = vendaAtual.ID
							});
						}
						else
						{
							vendaPag.ID = pagamentoID;
							pagamentos.Add(vendaPag);
						}
					}
					catch (Exception ex)
					{
						mySqlTransaction.Rollback();
						throw ex;
					}
					// The grid row is added in the same order as the list, keeping row index equal
					// to list index.
					int linha = gridPagamentos.Rows.Add();
					bool valoresDefinidos = gridPagamentos.Rows[linha].SetValues(titulo.Descricao, valorPago.ToString(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(4551)));
				}
				AtualizarTotais();
				txtCodigoTitulo.Text = string.Empty;
				txtDescricaoTitulo.Text = string.Empty;
				txtValor.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(4511);
				bool enabled = txtCodigoTitulo.Focus();
				// The value box is left holding the remaining amount for the next payment.
				txtValor.Text = valorRestante.ToString(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(4551));
				Application.DoEvents();
				// Reaching zero, or going below it, finishes the sale straight away, including
				// during the instalment loop.
				if (valorRestante <= 0m)
				{
					FinalizarPagamento();
				}
			}
			catch (Exception ex2)
			{
				// The error is shown to the cashier and then rethrown to the caller.
				Util.Mensagem(ex2.Message);
				throw ex2;
			}
		}

		/// <summary>
		/// KeyPreview is set in InitializeComponent, so this sees keys before the focused control.
		/// F1 opens discount/increase, Enter closes only a finished sale, and Escape has three
		/// outcomes.
		/// </summary>
		private void frmPagamento_KeyDown(object sender, KeyEventArgs e)
		{
			switch (e.KeyCode)
			{
			case Keys.F1:
				AbrirDescontoAcrescimo();
				break;
			case Keys.Return:
				if (vendaFinalizada)
				{
					base.DialogResult = DialogResult.OK;
				}
				break;
			case Keys.Escape:
				if (vendaFinalizada)
				{
					base.DialogResult = DialogResult.OK;
				}
				else if (!txtCodigoTitulo.ContainsFocus)
				{
					txtDescricaoTitulo.Text = string.Empty;
					txtCodigoTitulo.Text = string.Empty;
					bool enabled = txtCodigoTitulo.Focus();
				}
				else
				{
					if (pagamentos.Count > 0)
					{
						EstornarPagamentos(new List<VendaPag>(pagamentos));
					}
					base.DialogResult = DialogResult.Cancel;
				}
				break;
			}
		}

		/// <summary>
		/// Acts only when the code box text changed since it was last processed. A negative code -n
		/// undoes the nth payment: -2 with three payments confirms, undoes `pagamentos[1]` and
		/// removes grid row 1, while -5 with three payments shows a message.
		/// </summary>
		private void ProcessarCodigoTitulo()
		{
			if (!string.IsNullOrEmpty(txtCodigoTitulo.Text) && txtCodigoTitulo.IsModified)
			{
				int codigo = 0;
				int.TryParse(txtCodigoTitulo.Text, out codigo);
				if (codigo < 0)
				{
					int posicao = codigo * -1;
					if (posicao > pagamentos.Count)
					{
						Util.Mensagem(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13765));
					}
					else
					{
						if (Util.ConfirmarOperacao(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13832)) == DialogResult.OK)
						{
							PDV.Modelos.VendaPag vendaPag = pagamentos[posicao - 1];
							EstornarPagamento(vendaPag);
							gridPagamentos.Rows.RemoveAt(posicao - 1);
							Util.Mensagem(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13897));
						}
						txtCodigoTitulo.ResetText();
						txtCodigoTitulo.Focus();
						return;
					}
				}
				PDV.Modelos.Titulo titulo = PDV.Modelos.Titulo.CarregarTituloPorCodigo(codigo);
				if (titulo != null)
				{
					txtDescricaoTitulo.Text = titulo.Descricao;
					// The instalment type disables the value box, since amounts come from the
					// instalment dialog, and needs a real customer. A missing or default customer
					// must be chosen first, and cancelling that choice abandons the payment.
					if (titulo.TipoTitulo == A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13449))
					{
						txtValor.Enabled = false;
						if (vendaAtual.ClienteID == 0 || vendaAtual.ClienteID == AppInfo.Configuracao.ClientePadraoID)
						{
							frmCliente frmCliente = new frmCliente();
							if (frmCliente.ShowDialog() == DialogResult.OK)
							{
								vendaAtual.AlterarCliente(frmCliente.ClienteSelecionado);
								// A customer without CPF/CNPJ can have consumer data typed in when
								// the cashier answers Yes; the customer ID stays that of the
								// selected customer.
								if (string.IsNullOrEmpty(frmCliente.ClienteSelecionado.CNPJ_CPF) && XtraMessageBox.Show(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(13938), A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14198), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) == DialogResult.Yes)
								{
									using (frmDadosConsumidor frmDadosConsumidor = new frmDadosConsumidor
									{
										Nome = vendaAtual?.ClienteNome,
										CNPJ_CPF = vendaAtual?.ClienteCNPJCPF,
										RG_IE = vendaAtual?.ClienteIERG,
										Endereco = vendaAtual?.ClienteEndereco,
										Bairro = vendaAtual?.ClienteBairro,
										Numero = vendaAtual?.ClienteNumero,
										UF = vendaAtual?.ClienteUF,
										CidadeID = ((vendaAtual != null) ? vendaAtual.ClienteCidadeID : 0),
										CEP = vendaAtual?.ClienteCEP,
										TipoPessoa = vendaAtual?.ClienteTipoPessoa
									})
									{
										if (frmDadosConsumidor.ShowDialog() == DialogResult.OK)
										{
											vendaAtual.AlterarCliente(new PDV.Modelos.Cliente
											{
												ID = frmCliente.ClienteSelecionado.ID,
												NomeFantasia = frmDadosConsumidor.Nome,
												RazaoSocial = frmDadosConsumidor.Nome,
												CNPJ_CPF = frmDadosConsumidor.CNPJ_CPF,
												TipoPessoa = frmDadosConsumidor.TipoPessoa,
												Logradouro = frmDadosConsumidor.Endereco,
												Numero = frmDadosConsumidor.Numero,
												Bairro = frmDadosConsumidor.Bairro,
												UF = frmDadosConsumidor.UF,
												CidadeID = frmDadosConsumidor.CidadeID,
												IE_RG = frmDadosConsumidor.RG_IE,
												CEP = frmDadosConsumidor.CEP
											});
										}
									}
								}
								AtualizarCliente();
							}
							else
							{
								return;
							}
						}
						// The plan dialog and the instalment dialog both receive the current
						// payments. The instalment dialog also gets the sale's liquid total, and
						// cancelling it returns with planoSelecionado already set.
						frmSelecionarPlanoPagamento frmSelecionarPlanoPagamento = new frmSelecionarPlanoPagamento(pagamentos);
						if (((Form)frmSelecionarPlanoPagamento).ShowDialog() == DialogResult.OK)
						{
							planoSelecionado = frmSelecionarPlanoPagamento.PlanoSelecionado;
							frmDadosParcelamento frmDadosParcelamento = new frmDadosParcelamento(frmSelecionarPlanoPagamento.PlanoSelecionado, vendaAtual.ValorLiquido, pagamentos);
							if (((Form)frmDadosParcelamento).ShowDialog() != DialogResult.OK)
							{
								return;
							}
							// Checks run against the server database under a splash screen. Both
							// flags start false and become true only when a check passes or a
							// supervisor with the matching permission authorizes. A cancelled
							// authorization or an exception leaves a flag false, and the payment
							// is abandoned below.
							if (AppInfo.Configuracao.ConsultarLimiteCredito || AppInfo.Configuracao.ConsultarInadimplente)
							{
								bool creditoLiberado = false;
								bool inadimplenciaLiberada = false;
								Util.ExecutarComSplash(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14221), () =>
								{
									try
									{
										using (Conexao conexao = Conexao.Inicializar(AppInfo.Servidor))
										{
											if (AppInfo.Configuracao.ConsultarLimiteCredito)
											{
												using (MySqlCommand mySqlCommand = conexao.Connection.CreateCommand())
												{
													mySqlCommand.CommandText = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(79592);
													mySqlCommand.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(79806), vendaAtual.ClienteID);
													// Example: a scalar of 200 against 300 remaining
													// requires the credit-excess authorization.
													if (Convert.ToDecimal(mySqlCommand.ExecuteScalar()) < valorRestante)
													{
														frmAutorizacao autorizacao = new frmAutorizacao(TipoOperacaoEnum.LiberarCreditoExcedido);
														if (((Form)autorizacao).ShowDialog() == DialogResult.OK)
														{
															creditoLiberado = Util.VerificarPermissao(autorizacao.UsuarioID, TipoOperacaoEnum.LiberarCreditoExcedido, false);
															if (!creditoLiberado)
															{
																Util.Mensagem(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(79825));
															}
														}
														else
														{
															creditoLiberado = false;
															// This return leaves only the lambda; the false flag
															// makes the code after the splash return too.
															return;
														}
													}
													else
													{
														creditoLiberado = true;
													}
												}
											}
											else
											{
												creditoLiberado = true;
											}
											if (AppInfo.Configuracao.ConsultarInadimplente)
											{
												using (MySqlCommand mySqlCommand2 = conexao.Connection.CreateCommand())
												{
													mySqlCommand2.CommandText = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(79946);
													mySqlCommand2.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(79806), vendaAtual.ClienteID);
													mySqlCommand2.Parameters.AddWithValue(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(80608), AppInfo.Configuracao.DiasCarenciaInadimplencia);
													// A positive count from the query, which takes the
													// client ID and DiasCarenciaInadimplencia, requires
													// the overdue-customer authorization.
													if (Convert.ToInt32(mySqlCommand2.ExecuteScalar()) > 0)
													{
														frmAutorizacao autorizacao2 = new frmAutorizacao(TipoOperacaoEnum.LiberarInadimplente);
														if (((Form)autorizacao2).ShowDialog() == DialogResult.OK)
														{
															inadimplenciaLiberada = Util.VerificarPermissao(autorizacao2.UsuarioID, TipoOperacaoEnum.LiberarInadimplente, false);
															if (!inadimplenciaLiberada)
															{
																Util.Mensagem(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(80625));
															}
														}
														else
														{
															inadimplenciaLiberada = false;
															return;
														}
													}
													else
													{
														inadimplenciaLiberada = true;
													}
												}
											}
											else
											{
												inadimplenciaLiberada = true;
											}
										}
									}
									catch (Exception ex)
									{
										Util.Mensagem(ex.Message);
									}
								});
								if (!creditoLiberado || !inadimplenciaLiberada)
								{
									return;
								}
							}
							txtValor.Text = valorRestante.ToString();
							// Only instalments with ID 0, which are not yet stored, are recorded.
							// Each takes this payment type and goes through AdicionarPagamento,
							// which may finish the sale partway through the loop.
							PDV.Modelos.VendaPag[] parcelas = frmDadosParcelamento.ListaParcelas.Where((PDV.Modelos.VendaPag parcela) => parcela.ID == 0).ToArray();
							foreach (PDV.Modelos.VendaPag parcela in parcelas)
							{
								parcela.TituloID = titulo.ID;
								parcela.TituloDescricao = titulo.Descricao;
								parcela.TituloTipo = titulo.TipoTitulo;
								AdicionarPagamento(null, parcela);
							}
						}
						else
						{
							// A cancelled plan dialog clears the plan, so AdicionarPagamento will
							// refuse this type until one is chosen.
							planoSelecionado = null;
							bool enabled = txtCodigoTitulo.Focus();
						}
					}
					else
					{
						// Any other type moves to the value box, where Enter records the payment.
						txtValor.Enabled = true;
						bool enabled = txtValor.Focus();
						if (!string.IsNullOrEmpty(txtValor.Text))
						{
							txtValor.SelectAll();
						}
					}
				}
				else
				{
					// An unknown code keeps focus in the code box and shows an error.
					bool enabled = txtCodigoTitulo.Focus();
					DialogResult dialogResult = XtraMessageBox.Show(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14282), A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(973), MessageBoxButtons.OK, MessageBoxIcon.Hand);
				}
			}
		}

		private void txtCodigoTitulo_Leave(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// The form-level handler runs first, because KeyPreview is set, so Escape here only clears
		/// text when that handler did not close the form.
		/// </summary>
		private void txtCodigoTitulo_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				txtCodigoTitulo.Text = string.Empty;
			}
			else if (e.KeyCode == Keys.Return && !string.IsNullOrEmpty(txtCodigoTitulo.Text))
			{
				ProcessarCodigoTitulo();
			}
		}

		private void frmPagamento_Shown(object sender, EventArgs e)
		{
			bool enabled = txtCodigoTitulo.Focus();
		}

		private void frmPagamento_Resize(object sender, EventArgs e)
		{
		}

		private void gridPagamentos_Resize(object sender, EventArgs e)
		{
			// The description column fills whatever width the value column leaves: a grid of 649
			// with a value column of 136 gives 513.
			gridPagamentos.Columns[0].Width = gridPagamentos.Width - gridPagamentos.Columns[1].Width;
		}

		private void txtValor_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Return)
			{
				// Enter in the value box records a payment from the boxes rather than from an
				// instalment.
				AdicionarPagamento(null, null);
			}
		}

		private void frmPagamento_Load(object sender, EventArgs e)
		{
			// The list starts with a blank line, followed by each payment type whose CodigoPDV is
			// above zero, shown with its code and description.
			txtValor.Text = valorRestante.ToString(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(4551));
			lstFormasPagamento.Items.Clear();
			lstFormasPagamento.Items.Add((object)"");
			foreach (PDV.Modelos.Titulo item in from titulo in PDV.Modelos.Titulo.CarregarTodosTitulos()
			where titulo.CodigoPDV > 0
			select titulo)
			{
				lstFormasPagamento.Items.Add(string.Format(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14347), item.CodigoPDV, item.Descricao));
			}
		}

		private void AbrirDescontoAcrescimo()
		{
			// The button is hidden by FinalizarPagamento, so this does nothing once the sale is
			// finished.
			if (btnDescontoAcrescimo.Visible)
			{
				using (frmDescAcresc frmDescAcresc = new frmDescAcresc(vendaAtual))
				{
					if (frmDescAcresc.ShowDialog() == DialogResult.OK)
					{
						AtualizarTotais();
						txtValor.Text = valorRestante.ToString(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(4551));
						// A discount can bring the remaining amount to zero or below, which
						// finishes the sale without any further payment.
						if (valorRestante <= 0m)
						{
							FinalizarPagamento();
						}
					}
				}
			}
		}

		private void btnDescontoAcrescimo_Click(object sender, EventArgs e)
		{
			AbrirDescontoAcrescimo();
		}

		protected override void Dispose(bool disposing)
		{
			// components is disposed only when disposing is true and it was created.
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Builds the layout: a status header, a left panel with the customer bar, the code,
		/// description and value boxes and the payments grid, a right column with payment types and
		/// summary labels, and a footer with totals and the discount button. It also wires the
		/// event handlers and sets KeyPreview, which frmPagamento_KeyDown depends on.
		/// </summary>
		private void InitializeComponent()
		{
			DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
			DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
			DataGridViewCellStyle dataGridViewCellStyle3 = new DataGridViewCellStyle();
			DataGridViewCellStyle dataGridViewCellStyle4 = new DataGridViewCellStyle();
			ComponentResourceManager resources = new ComponentResourceManager(typeof(frmPagamento));
			pnlRodape = new PanelControl();
			btnDescontoAcrescimo = new MetroButton();
			lblInstrucaoSaida = new Label();
			lblValorRestante = new Label();
			lblTituloRestante = new Label();
			lblValorLiquido = new Label();
			lblLiquido = new Label();
			txtDescricaoTitulo = new ButtonEdit();
			txtValor = new ButtonEdit();
			lblTitulo = new Label();
			lblValor = new Label();
			txtCodigoTitulo = new ButtonEdit();
			pnlPagamentos = new Panel();
			gridPagamentos = new MetroGrid();
			colDescricao = new DataGridViewTextBoxColumn();
			colValor = new DataGridViewTextBoxColumn();
			pnlCliente = new Panel();
			lblCliente = new Label();
			lblStatus = new Label();
			pnlCabecalho = new PanelControl();
			pnlFormas = new Panel();
			lblFormas = new Label();
			lstFormasPagamento = new ListBox();
			pnlResumo = new Panel();
			lblResumo = new Label();
			lblValorAcrescimo = new Label();
			lblAcrescimo = new Label();
			lblValorBruto = new Label();
			lblBruto = new Label();
			lblValorDesconto = new Label();
			lblDesconto = new Label();
			((ISupportInitialize)pnlRodape).BeginInit();
			pnlRodape.SuspendLayout();
			((ISupportInitialize)txtDescricaoTitulo.Properties).BeginInit();
			((ISupportInitialize)txtValor.Properties).BeginInit();
			((ISupportInitialize)txtCodigoTitulo.Properties).BeginInit();
			pnlPagamentos.SuspendLayout();
			((ISupportInitialize)gridPagamentos).BeginInit();
			pnlCliente.SuspendLayout();
			((ISupportInitialize)pnlCabecalho).BeginInit();
			pnlCabecalho.SuspendLayout();
			pnlFormas.SuspendLayout();
			pnlResumo.SuspendLayout();
			SuspendLayout();
			pnlRodape.Appearance.BackColor = Color.FromArgb(0, 89, 133);
			pnlRodape.Appearance.Options.UseBackColor = true;
			pnlRodape.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
			pnlRodape.Controls.Add(btnDescontoAcrescimo);
			pnlRodape.Controls.Add(lblInstrucaoSaida);
			pnlRodape.Controls.Add(lblValorRestante);
			pnlRodape.Controls.Add(lblTituloRestante);
			pnlRodape.Controls.Add(lblValorLiquido);
			pnlRodape.Controls.Add(lblLiquido);
			pnlRodape.Dock = DockStyle.Bottom;
			pnlRodape.Location = new Point(0, 834);
			pnlRodape.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
			pnlRodape.LookAndFeel.UseDefaultLookAndFeel = false;
			pnlRodape.Margin = new Padding(4);
			pnlRodape.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14366);
			pnlRodape.Size = new Size(1365, 111);
			pnlRodape.TabIndex = 26;
			btnDescontoAcrescimo.Highlight = true;
			btnDescontoAcrescimo.Location = new Point(19, 7);
			btnDescontoAcrescimo.Margin = new Padding(4);
			btnDescontoAcrescimo.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14393);
			btnDescontoAcrescimo.Size = new Size(164, 59);
			btnDescontoAcrescimo.TabIndex = 25;
			btnDescontoAcrescimo.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14420);
			btnDescontoAcrescimo.UseSelectable = true;
			btnDescontoAcrescimo.Click += btnDescontoAcrescimo_Click;
			lblInstrucaoSaida.AutoSize = true;
			lblInstrucaoSaida.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 6.75f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblInstrucaoSaida.ForeColor = Color.White;
			lblInstrucaoSaida.Location = new Point(16, 86);
			lblInstrucaoSaida.Margin = new Padding(4, 0, 4, 0);
			lblInstrucaoSaida.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14457);
			lblInstrucaoSaida.Size = new Size(379, 14);
			lblInstrucaoSaida.TabIndex = 24;
			lblInstrucaoSaida.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14490);
			lblInstrucaoSaida.Visible = false;
			lblValorRestante.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			lblValorRestante.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 36f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblValorRestante.ForeColor = Color.White;
			lblValorRestante.Location = new Point(912, 28);
			lblValorRestante.Margin = new Padding(4, 0, 4, 0);
			lblValorRestante.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14595);
			lblValorRestante.RightToLeft = RightToLeft.Yes;
			lblValorRestante.Size = new Size(437, 71);
			lblValorRestante.TabIndex = 23;
			lblValorRestante.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(2410);
			lblTituloRestante.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			lblTituloRestante.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 6.75f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblTituloRestante.ForeColor = Color.White;
			lblTituloRestante.Location = new Point(1085, 15);
			lblTituloRestante.Margin = new Padding(4, 0, 4, 0);
			lblTituloRestante.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14628);
			lblTituloRestante.RightToLeft = RightToLeft.Yes;
			lblTituloRestante.Size = new Size(241, 14);
			lblTituloRestante.TabIndex = 22;
			lblTituloRestante.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11074);
			lblValorLiquido.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			lblValorLiquido.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 36f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblValorLiquido.ForeColor = Color.White;
			lblValorLiquido.Location = new Point(231, 28);
			lblValorLiquido.Margin = new Padding(4, 0, 4, 0);
			lblValorLiquido.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14661);
			lblValorLiquido.RightToLeft = RightToLeft.Yes;
			lblValorLiquido.Size = new Size(673, 71);
			lblValorLiquido.TabIndex = 21;
			lblValorLiquido.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(2410);
			lblLiquido.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			lblLiquido.AutoSize = true;
			lblLiquido.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 6.75f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblLiquido.ForeColor = Color.White;
			lblLiquido.Location = new Point(784, 15);
			lblLiquido.Margin = new Padding(4, 0, 4, 0);
			lblLiquido.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14688);
			lblLiquido.Size = new Size(92, 14);
			lblLiquido.TabIndex = 20;
			lblLiquido.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(5809);
			txtDescricaoTitulo.Location = new Point(105, 69);
			txtDescricaoTitulo.Margin = new Padding(4);
			txtDescricaoTitulo.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14703);
			txtDescricaoTitulo.Properties.Appearance.BackColor = Color.WhiteSmoke;
			txtDescricaoTitulo.Properties.Appearance.BorderColor = Color.FromArgb(0, 174, 219);
			txtDescricaoTitulo.Properties.Appearance.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 27.75f, FontStyle.Regular, GraphicsUnit.Point, 0);
			txtDescricaoTitulo.Properties.Appearance.Options.UseBackColor = true;
			txtDescricaoTitulo.Properties.Appearance.Options.UseBorderColor = true;
			txtDescricaoTitulo.Properties.Appearance.Options.UseFont = true;
			txtDescricaoTitulo.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple;
			txtDescricaoTitulo.Properties.CharacterCasing = CharacterCasing.Upper;
			txtDescricaoTitulo.Size = new Size(557, 62);
			txtDescricaoTitulo.TabIndex = 36;
			txtDescricaoTitulo.TabStop = false;
			txtValor.EditValue = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(4511);
			txtValor.Location = new Point(13, 155);
			txtValor.Margin = new Padding(4);
			txtValor.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(2578);
			txtValor.Properties.Appearance.BackColor = Color.WhiteSmoke;
			txtValor.Properties.Appearance.BorderColor = Color.FromArgb(0, 174, 219);
			txtValor.Properties.Appearance.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 27.75f, FontStyle.Regular, GraphicsUnit.Point, 0);
			txtValor.Properties.Appearance.Options.UseBackColor = true;
			txtValor.Properties.Appearance.Options.UseBorderColor = true;
			txtValor.Properties.Appearance.Options.UseFont = true;
			txtValor.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple;
			txtValor.Properties.CharacterCasing = CharacterCasing.Upper;
			txtValor.RightToLeft = RightToLeft.Yes;
			txtValor.Size = new Size(649, 62);
			txtValor.TabIndex = 38;
			txtValor.KeyDown += txtValor_KeyDown;
			lblTitulo.AutoSize = true;
			lblTitulo.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 6.75f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblTitulo.ForeColor = Color.DimGray;
			lblTitulo.Location = new Point(11, 52);
			lblTitulo.Margin = new Padding(4, 0, 4, 0);
			lblTitulo.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(3792);
			lblTitulo.Size = new Size(50, 14);
			lblTitulo.TabIndex = 34;
			lblTitulo.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(7157);
			lblValor.AutoSize = true;
			lblValor.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 6.75f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblValor.ForeColor = Color.DimGray;
			lblValor.Location = new Point(11, 138);
			lblValor.Margin = new Padding(4, 0, 4, 0);
			lblValor.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(1454);
			lblValor.Size = new Size(49, 14);
			lblValor.TabIndex = 37;
			lblValor.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(7612);
			txtCodigoTitulo.Location = new Point(13, 69);
			txtCodigoTitulo.Margin = new Padding(4);
			txtCodigoTitulo.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14740);
			txtCodigoTitulo.Properties.Appearance.BackColor = Color.WhiteSmoke;
			txtCodigoTitulo.Properties.Appearance.BorderColor = Color.FromArgb(0, 174, 219);
			txtCodigoTitulo.Properties.Appearance.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 27.75f, FontStyle.Regular, GraphicsUnit.Point, 0);
			txtCodigoTitulo.Properties.Appearance.Options.UseBackColor = true;
			txtCodigoTitulo.Properties.Appearance.Options.UseBorderColor = true;
			txtCodigoTitulo.Properties.Appearance.Options.UseFont = true;
			txtCodigoTitulo.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple;
			txtCodigoTitulo.Properties.CharacterCasing = CharacterCasing.Upper;
			txtCodigoTitulo.Size = new Size(84, 62);
			txtCodigoTitulo.TabIndex = 35;
			txtCodigoTitulo.KeyDown += txtCodigoTitulo_KeyDown;
			txtCodigoTitulo.Leave += txtCodigoTitulo_Leave;
			pnlPagamentos.Controls.Add(gridPagamentos);
			pnlPagamentos.Controls.Add(pnlCliente);
			pnlPagamentos.Controls.Add(txtCodigoTitulo);
			pnlPagamentos.Controls.Add(lblValor);
			pnlPagamentos.Controls.Add(txtDescricaoTitulo);
			pnlPagamentos.Controls.Add(lblTitulo);
			pnlPagamentos.Controls.Add(txtValor);
			pnlPagamentos.Dock = DockStyle.Left;
			pnlPagamentos.Location = new Point(0, 122);
			pnlPagamentos.Margin = new Padding(4);
			pnlPagamentos.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14771);
			pnlPagamentos.Size = new Size(679, 712);
			pnlPagamentos.TabIndex = 40;
			gridPagamentos.AllowUserToResizeRows = false;
			gridPagamentos.BackgroundColor = Color.FromArgb(255, 255, 255);
			gridPagamentos.BorderStyle = BorderStyle.None;
			gridPagamentos.CellBorderStyle = DataGridViewCellBorderStyle.None;
			gridPagamentos.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None;
			dataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle1.BackColor = Color.FromArgb(0, 89, 133);
			dataGridViewCellStyle1.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14794), 14.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
			dataGridViewCellStyle1.ForeColor = Color.FromArgb(255, 255, 255);
			dataGridViewCellStyle1.SelectionBackColor = Color.FromArgb(0, 89, 133);
			dataGridViewCellStyle1.SelectionForeColor = Color.FromArgb(17, 17, 17);
			dataGridViewCellStyle1.WrapMode = DataGridViewTriState.True;
			gridPagamentos.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
			gridPagamentos.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			gridPagamentos.Columns.AddRange(new DataGridViewColumn[] { colDescricao, colValor });
			dataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle2.BackColor = Color.FromArgb(255, 255, 255);
			dataGridViewCellStyle2.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14794), 14.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
			dataGridViewCellStyle2.ForeColor = Color.Black;
			dataGridViewCellStyle2.SelectionBackColor = Color.White;
			dataGridViewCellStyle2.SelectionForeColor = Color.Black;
			dataGridViewCellStyle2.WrapMode = DataGridViewTriState.False;
			gridPagamentos.DefaultCellStyle = dataGridViewCellStyle2;
			gridPagamentos.EnableHeadersVisualStyles = false;
			gridPagamentos.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14794), 11f, FontStyle.Regular, GraphicsUnit.Pixel);
			gridPagamentos.GridColor = Color.FromArgb(255, 255, 255);
			gridPagamentos.Location = new Point(13, 229);
			gridPagamentos.Margin = new Padding(4);
			gridPagamentos.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(5588);
			gridPagamentos.ReadOnly = true;
			gridPagamentos.RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None;
			dataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle3.BackColor = Color.FromArgb(0, 89, 133);
			dataGridViewCellStyle3.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14794), 14.25f, FontStyle.Regular, GraphicsUnit.Point, 0);
			dataGridViewCellStyle3.ForeColor = Color.FromArgb(255, 255, 255);
			dataGridViewCellStyle3.SelectionBackColor = Color.FromArgb(0, 89, 133);
			dataGridViewCellStyle3.SelectionForeColor = Color.FromArgb(17, 17, 17);
			dataGridViewCellStyle3.WrapMode = DataGridViewTriState.True;
			gridPagamentos.RowHeadersDefaultCellStyle = dataGridViewCellStyle3;
			gridPagamentos.RowHeadersVisible = false;
			gridPagamentos.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
			gridPagamentos.ScrollBars = ScrollBars.None;
			gridPagamentos.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
			gridPagamentos.Size = new Size(649, 409);
			gridPagamentos.TabIndex = 41;
			gridPagamentos.Resize += gridPagamentos_Resize;
			colDescricao.DataPropertyName = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14811);
			colDescricao.HeaderText = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(7157);
			colDescricao.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(7201);
			colDescricao.ReadOnly = true;
			colDescricao.Width = 350;
			dataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleRight;
			colValor.DefaultCellStyle = dataGridViewCellStyle4;
			colValor.HeaderText = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(7612);
			colValor.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(7284);
			colValor.ReadOnly = true;
			colValor.Width = 136;
			pnlCliente.BackColor = Color.FromArgb(0, 89, 133);
			pnlCliente.Controls.Add(lblCliente);
			pnlCliente.Dock = DockStyle.Top;
			pnlCliente.Location = new Point(0, 0);
			pnlCliente.Margin = new Padding(4);
			pnlCliente.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14824);
			pnlCliente.Size = new Size(679, 42);
			pnlCliente.TabIndex = 39;
			lblCliente.AutoSize = true;
			lblCliente.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 9f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblCliente.ForeColor = Color.WhiteSmoke;
			lblCliente.Location = new Point(9, 11);
			lblCliente.Margin = new Padding(4, 0, 4, 0);
			lblCliente.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14851);
			lblCliente.Size = new Size(242, 18);
			lblCliente.TabIndex = 23;
			lblCliente.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(11004);
			lblStatus.BackColor = Color.Transparent;
			lblStatus.Dock = DockStyle.Top;
			lblStatus.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 36f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblStatus.ForeColor = Color.White;
			lblStatus.Location = new Point(0, 0);
			lblStatus.Margin = new Padding(4, 0, 67, 0);
			lblStatus.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(240);
			lblStatus.Size = new Size(1365, 100);
			lblStatus.TabIndex = 22;
			lblStatus.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14880);
			lblStatus.TextAlign = ContentAlignment.MiddleCenter;
			pnlCabecalho.Appearance.BackColor = Color.FromArgb(0, 89, 133);
			pnlCabecalho.Appearance.Options.UseBackColor = true;
			pnlCabecalho.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
			pnlCabecalho.Controls.Add(lblStatus);
			pnlCabecalho.Dock = DockStyle.Top;
			pnlCabecalho.Location = new Point(0, 0);
			pnlCabecalho.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat;
			pnlCabecalho.LookAndFeel.UseDefaultLookAndFeel = false;
			pnlCabecalho.Margin = new Padding(4);
			pnlCabecalho.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(200);
			pnlCabecalho.Size = new Size(1365, 122);
			pnlCabecalho.TabIndex = 25;
			pnlFormas.BackColor = Color.FromArgb(0, 89, 133);
			pnlFormas.Controls.Add(lblFormas);
			pnlFormas.Dock = DockStyle.Top;
			pnlFormas.Location = new Point(679, 122);
			pnlFormas.Margin = new Padding(4);
			pnlFormas.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14919);
			pnlFormas.Size = new Size(686, 42);
			pnlFormas.TabIndex = 42;
			lblFormas.AutoSize = true;
			lblFormas.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 9f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblFormas.ForeColor = Color.WhiteSmoke;
			lblFormas.Location = new Point(9, 11);
			lblFormas.Margin = new Padding(4, 0, 4, 0);
			lblFormas.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(1401);
			lblFormas.Size = new Size(184, 18);
			lblFormas.TabIndex = 23;
			lblFormas.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14932);
			lstFormasPagamento.BorderStyle = BorderStyle.None;
			lstFormasPagamento.Dock = DockStyle.Top;
			lstFormasPagamento.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 12f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lstFormasPagamento.ForeColor = Color.FromArgb(0, 89, 133);
			lstFormasPagamento.FormattingEnabled = true;
			lstFormasPagamento.ItemHeight = 24;
			lstFormasPagamento.Location = new Point(679, 164);
			lstFormasPagamento.Margin = new Padding(4);
			lstFormasPagamento.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14971);
			lstFormasPagamento.Size = new Size(686, 168);
			lstFormasPagamento.TabIndex = 44;
			pnlResumo.BackColor = Color.FromArgb(0, 89, 133);
			pnlResumo.Controls.Add(lblResumo);
			pnlResumo.Dock = DockStyle.Top;
			pnlResumo.Location = new Point(679, 332);
			pnlResumo.Margin = new Padding(4);
			pnlResumo.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(14992);
			pnlResumo.Size = new Size(686, 32);
			pnlResumo.TabIndex = 45;
			lblResumo.AutoSize = true;
			lblResumo.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 9f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblResumo.ForeColor = Color.WhiteSmoke;
			lblResumo.Location = new Point(9, 6);
			lblResumo.Margin = new Padding(4, 0, 4, 0);
			lblResumo.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(1633);
			lblResumo.Size = new Size(65, 18);
			lblResumo.TabIndex = 23;
			lblResumo.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(15005);
			lblValorAcrescimo.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			lblValorAcrescimo.BackColor = Color.White;
			lblValorAcrescimo.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 21.75f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblValorAcrescimo.ForeColor = Color.FromArgb(0, 89, 133);
			lblValorAcrescimo.Location = new Point(1163, 416);
			lblValorAcrescimo.Margin = new Padding(4, 0, 4, 0);
			lblValorAcrescimo.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(15018);
			lblValorAcrescimo.RightToLeft = RightToLeft.Yes;
			lblValorAcrescimo.Size = new Size(193, 48);
			lblValorAcrescimo.TabIndex = 47;
			lblValorAcrescimo.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(2410);
			lblAcrescimo.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			lblAcrescimo.AutoSize = true;
			lblAcrescimo.BackColor = Color.White;
			lblAcrescimo.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 6.75f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblAcrescimo.ForeColor = Color.FromArgb(0, 89, 133);
			lblAcrescimo.Location = new Point(1252, 402);
			lblAcrescimo.Margin = new Padding(4, 0, 4, 0);
			lblAcrescimo.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(1134);
			lblAcrescimo.Size = new Size(81, 14);
			lblAcrescimo.TabIndex = 46;
			lblAcrescimo.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(1859);
			lblValorBruto.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			lblValorBruto.BackColor = Color.White;
			lblValorBruto.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 21.75f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblValorBruto.ForeColor = Color.FromArgb(0, 89, 133);
			lblValorBruto.Location = new Point(719, 416);
			lblValorBruto.Margin = new Padding(4, 0, 4, 0);
			lblValorBruto.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(15043);
			lblValorBruto.RightToLeft = RightToLeft.Yes;
			lblValorBruto.Size = new Size(193, 48);
			lblValorBruto.TabIndex = 49;
			lblValorBruto.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(2410);
			lblBruto.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			lblBruto.AutoSize = true;
			lblBruto.BackColor = Color.White;
			lblBruto.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 6.75f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblBruto.ForeColor = Color.FromArgb(0, 89, 133);
			lblBruto.Location = new Point(823, 402);
			lblBruto.Margin = new Padding(4, 0, 4, 0);
			lblBruto.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(1037);
			lblBruto.Size = new Size(70, 14);
			lblBruto.TabIndex = 48;
			lblBruto.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(15066);
			lblValorDesconto.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			lblValorDesconto.BackColor = Color.White;
			lblValorDesconto.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 21.75f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblValorDesconto.ForeColor = Color.FromArgb(0, 89, 133);
			lblValorDesconto.Location = new Point(955, 416);
			lblValorDesconto.Margin = new Padding(4, 0, 4, 0);
			lblValorDesconto.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(15083);
			lblValorDesconto.RightToLeft = RightToLeft.Yes;
			lblValorDesconto.Size = new Size(193, 48);
			lblValorDesconto.TabIndex = 51;
			lblValorDesconto.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(2410);
			lblDesconto.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			lblDesconto.AutoSize = true;
			lblDesconto.BackColor = Color.White;
			lblDesconto.Font = new Font(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(227), 6.75f, FontStyle.Bold, GraphicsUnit.Point, 0);
			lblDesconto.ForeColor = Color.FromArgb(0, 89, 133);
			lblDesconto.Location = new Point(1059, 402);
			lblDesconto.Margin = new Padding(4, 0, 4, 0);
			lblDesconto.Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(15106);
			lblDesconto.Size = new Size(72, 14);
			lblDesconto.TabIndex = 50;
			lblDesconto.Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(1825);
			AutoScaleDimensions = new SizeF(8f, 16f);
			AutoScaleMode = AutoScaleMode.Font;
			BackColor = Color.White;
			ClientSize = new Size(1365, 945);
			Controls.Add(lblValorDesconto);
			Controls.Add(lblDesconto);
			Controls.Add(lblValorBruto);
			Controls.Add(lblBruto);
			Controls.Add(lblValorAcrescimo);
			Controls.Add(lblAcrescimo);
			Controls.Add(pnlResumo);
			Controls.Add(lstFormasPagamento);
			Controls.Add(pnlFormas);
			Controls.Add(pnlPagamentos);
			Controls.Add(pnlRodape);
			Controls.Add(pnlCabecalho);
			FormBorderStyle = FormBorderStyle.None;
			Icon = (Icon)resources.GetObject(A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(395));
			KeyPreview = true;
			Margin = new Padding(4);
			Name = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(15121);
			StartPosition = FormStartPosition.Manual;
			Text = A.cc03bc2061758a3e63e4cbb2605311bd9.cedb65818ce9e953d6502913e4c731d32(15146);
			Load += frmPagamento_Load;
			Shown += frmPagamento_Shown;
			KeyDown += frmPagamento_KeyDown;
			Resize += frmPagamento_Resize;
			((ISupportInitialize)pnlRodape).EndInit();
			pnlRodape.ResumeLayout(false);
			pnlRodape.PerformLayout();
			((ISupportInitialize)txtDescricaoTitulo.Properties).EndInit();
			((ISupportInitialize)txtValor.Properties).EndInit();
			((ISupportInitialize)txtCodigoTitulo.Properties).EndInit();
			pnlPagamentos.ResumeLayout(false);
			pnlPagamentos.PerformLayout();
			((ISupportInitialize)gridPagamentos).EndInit();
			pnlCliente.ResumeLayout(false);
			pnlCliente.PerformLayout();
			((ISupportInitialize)pnlCabecalho).EndInit();
			pnlCabecalho.ResumeLayout(false);
			pnlFormas.ResumeLayout(false);
			pnlFormas.PerformLayout();
			pnlResumo.ResumeLayout(false);
			pnlResumo.PerformLayout();
			ResumeLayout(false);
			PerformLayout();
		}
	}
}
