/*
 * Runs the main sale screen of a point of sale. On construction it reopens the operator's last
 * open sale. It then takes typed product codes, scale labels or description searches, and sells
 * each item through AppInfo.Emissor before writing it to the local MySQL database. The current
 * sale lives in the venda field, where null means no sale is open; selling, choosing a customer or
 * entering consumer data starts one through IniciarVenda. Function keys and buttons open the
 * dialogs for payment, item and sale cancellation, product search, supply, withdrawal and the
 * menu. An accepted payment or a cancelled sale clears the screen and the field.
 */
namespace PDV
{
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Windows.Forms;
	using MySql.Data.MySqlClient;
	using PDV.Interfaces;
	using PDV.Modelos;
	using DevExpress.XtraEditors;
	using DevExpress.XtraGrid;
	using DevExpress.XtraGrid.Columns;
	using DevExpress.XtraGrid.Views.Grid;
	using MetroFramework.Controls;
	using MessageBox = System.Windows.Forms.MessageBox;
	using Form = System.Windows.Forms.Form;
	using System.Drawing;
	using Dapper;

	public partial class frmPrincipal : Form
	{
		#region Campos
		/// <summary>
		/// Created on first use by RetornarConexao and then kept open for the product searches and
		/// for sale cancellation, unlike the connections other methods open and dispose per call.
		/// </summary>
		private Conexao conexao;
		/// <summary>
		/// The sale being rung up, or null when none is open; every path that adds an item or sets
		/// a customer first starts a sale when this is null.
		/// </summary>
		private Venda venda;
		private Configuracao configuracao;
		private bool ativo;
		private IEmissor emissor;
		private bool processando;

		private IContainer components;
		private PanelControl panelControl1;
		private PictureBox pictureBox1;
		private Panel panel1;
		private Label lblNomeFuncionario;
		private Label label1;
		private Label lblHoraVenda;
		private Label lblDatadaVenda;
		private MetroButton metroButton1;
		private MetroButton metroButton2;
		private MetroButton metroButton3;
		private MetroButton metroButton4;
		private MetroButton metroButton5;
		private Panel panel8;
		private Panel panel9;
		private MetroButton metroButton6;
		private Panel panel10;
		private Panel panel11;
		private PanelControl panelControl2;
		private ButtonEdit tbxQuantidade;
		private ButtonEdit tbxValorUni;
		private ButtonEdit tbxProduto;
		private ButtonEdit txtBarra;
		private Label label2;
		private Label label6;
		private Label label7;
		private Panel panel12;
		private PanelControl panelControl3;
		private Panel panel13;
		private Label label8;
		private Label label9;
		private MetroGrid dataGridView1;
		private Panel panel14;
		private PanelControl panelControl4;
		private Label lblCliente;
		private Label lblItensCancelados;
		private PanelControl panelControl5;
		private Label lblValorLiquido;
		private Label label10;
		private GridControl dgvProdutos;
		private GridView gridView1;
		private GridColumn gridColumn1;
		private GridColumn gridColumn2;
		private Label label5;
		private Label label11;
		private DataGridViewTextBoxColumn CollumDgvCodigo;
		private DataGridViewTextBoxColumn CollumDgvDescricao;
		private DataGridViewTextBoxColumn CollumDgvValorUni;
		private DataGridViewTextBoxColumn CollumDgvQtd;
		private DataGridViewTextBoxColumn CollumDgvTotalVendaItem;
		private DataGridViewTextBoxColumn CollumDgvValotTotalAcrscDesconto;
		private Label label4;
		private Label label12;
		private PictureBox pictureBox2;
		private Label lblModo;
		private Label label13;
		private MetroButton metroButton7;
		private Panel panel15;
		#endregion

		#region Construtor
		public frmPrincipal()
		{
			// InitializeComponent must run first, because every later line writes to controls it
			// creates.
			InitializeComponent();

			lblOperador.Text = AppInfo.Usuario.Nome.ToUpper();
			this.PreencherHorarioPagina();

			// The product search list is moved onto the form itself and raised to the front, so
			// when shown it overlays the item grid at a fixed position instead of staying inside
			// its designer panel.
			gridControlItensVenda.Parent = this;
			gridControlItensVenda.Location = new Point(21, 189);
			gridControlItensVenda.BringToFront();

			lblCaixa.Text = AppInfo.Servidor;
			lblNumeroCaixa.Text = AppInfo.ModoTrabalho.ToString();

			// Runs last, once the grid and labels exist, because reopening a sale fills the item
			// grid and total label.
			Util.ExecutarComSplash("Carregando...", this.CarregarUltimaVenda);
		}

		#endregion

		#region Métodos Privados

		#region Top Panel		  
		private void PreencherHorarioPagina()
		{
			// Called from the constructor, the timer tick and the panel click, so the clock labels
			// only change on those events.
			lblDataConteudo.Text = DateTime.Today.ToShortDateString();
			lbl10.Text = DateTime.Now.ToShortTimeString();
		}
		#endregion

		#region Inicio Venda
		private void InicioVenda(int vendaID)
		{
			try
			{
				// The customer label is filled before the null check, so it reads "Não informado"
				// when no sale with this ID loads.
				this.venda = Venda.CarregarVenda(vendaID);
				this.PreencherNomeCliente();

				if (this.venda != null)
				{
					// The emitter gets the sale started again and each stored item sold again, so
					// its state matches the items already saved before the screen goes on.
					AppInfo.Emissor.IniciarVenda(this.venda, null);

					label3.Text = this.venda.ValorLiquido.ToString("0.#0");

					var itens = this.venda.CarregarListaItens();

					// AdicionarVendaItemNoGridView skips items flagged Cancelado; the emitter call
					// below it has no such check.
					foreach (VendaItem item in itens)
					{
						this.AdicionarVendaItemNoGridView(item);
						AppInfo.Emissor.VenderItem(item);
					}

					// A separate connection, opened and disposed inside this block, removes the
					// tb_venda row whose id equals the reopened sale's ID.
					using (Conexao conn = Conexao.Inicializar(AppInfo.Local))
					using (MySqlCommand comm = conn.Connection.CreateCommand())
					{
						comm.CommandText = @"DELETE FROM tb_venda WHERE id = @id";
						MySqlParameter idParameter = comm.Parameters.AddWithValue("@id", vendaID);

						int rowsAfecct = comm.ExecuteNonQuery();

						// The paid amount is reset in memory only; no database write follows here.
						this.venda.ValorPago = decimal.Zero;
					}
				}
			}
			catch (Exception err)
			{
				// With venda cleared after any failure, the next sale action starts a fresh sale
				// rather than working on a half-loaded one.
				this.venda = null;
				Util.Mensagem($@"Não foi possível carregar a lista de vendas a recuperar. Detalhes [{err.Message}]");
			}
		}

		#endregion

		#region Limpara Tela
		private void LimparTela()
		{
			// Used after an accepted payment and after a sale cancellation: fields reset, total
			// back to zero, the message label refilled, the sale dropped and the grid emptied.
			this.LimparCampos();
			label3.Text = 0m.ToString("0.#0");
			lblTotal.Text = "≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡≡";
			this.venda = null;
			metroGridProdutos.Rows.Clear();
		}

		public decimal Utilitarios { get; private set; }

		#endregion
		#region Preench Nome Cliente Venda
		private void PreencherNomeCliente()
		{
			// Shows the customer of the open sale in lblProdutos, or a fixed text when no sale is
			// open.
			if (this.venda != null)
			{
				lblProdutos.Text = @"Cliente: " + this.venda.ClienteNome;
			}
			else
				lblProdutos.Text = @"Cliente: Não informado";
		}
		#endregion

		#region Cancelar Item
		private void CancelarItem()
		{
			if (this.venda == null) return;
			// Needs an open sale; the dialog works on that sale and reports in ItensCancelados how
			// many items it cancelled.
			var frmItems = new frmCancelamentoItem(this.venda);

			frmItems.ShowDialog();

			if (frmItems.ItensCancelados <= 0) return;

			// Zero cancellations leave the screen untouched; otherwise totals are re-read and the
			// grid rebuilt from scratch, so rows of items now flagged Cancelado drop out.
			this.venda.RecarregarValoresVenda();

			metroGridProdutos.Rows.Clear();

			foreach (VendaItem item in this.venda.CarregarListaItens())
			{
				this.AdicionarVendaItemNoGridView(item);
			}

			lblTotal.Text =
				$@"{frmItems.ItensCancelados} iten(s) cancelado(s) com sucesso.";
			label3.Text = this.venda.ValorLiquido.ToString("0.#0");
		}
		#endregion
		 
		#region Cancelar Venda
		private void CancelarVenda()
		{
			if (this.venda == null) return;

			// Two gates apply: the operator confirms, then the user must hold the CancelarVenda
			// permission; a refusal only shows a message and keeps the sale open.
			if (Util.ConfirmarOperacao("Tem certeza que deseja cancelar a venda?") == DialogResult.OK)
			{
				if (Util.VerificarPermissao(AppInfo.Usuario.ID, TipoOperacaoEnum.CancelarVenda, true))
				{
					// The emitter is cancelled first, then the stored row is deleted, the sale is
					// marked CANCELADO (so it is not reloaded as open) and the screen cleared.
					bool cancelado = AppInfo.Emissor.CancelarVenda();

					// Apaga a venda do banco de dados
					using (MySqlCommand command = this.RetornarConexao().Connection.CreateCommand())
					{
						command.CommandText = @"DELETE FROM tb_venda WHERE id = @id";
						MySqlParameter idParameter = command.Parameters.AddWithValue("@id", this.venda.ID);
						var result = command.ExecuteNonQuery();
						// The same command is reused: the @id parameter added for the DELETE stays
						// in the collection, so the UPDATE only needs @status added.
						command.CommandText = @"UPDATE venda SET Status = @status WHERE ID = @id";
						command.Parameters.AddWithValue("@status", "CANCELADO");
						command.ExecuteNonQuery();
					}

					this.LimparTela();
				}
				else
				{
					Util.Mensagem("Operação não autorizada. Você não possui permissões suficientes para realizar esta operação.");
				}
			}
		}
		#endregion

		#region Abrir Pagamento
		private void AbrirPagamento()
		{
			// Payment needs an open sale with at least one item; an empty sale only gets a message
			// in lblTotal.
			if (this.venda == null) return;

			if (this.venda.CarregarListaItens().Count == 0)
			{
				lblTotal.Text = "Não existem itens para realizar o pagamento.";
				return;
			}

			// The payment dialog is given the main window's client size so it covers the same
			// area.
			var pagamento = new frmPagamento(this.venda)
			{
				ClientSize = this.ClientSize
			};

			var result = pagamento.ShowDialog();

			if (result == DialogResult.OK)
			{
				this.LimparTela();
			}

			// The customer label is refreshed whatever the dialog returns.
			this.PreencherNomeCliente();
		}
		#endregion

		#region Abrir Menu Principal	 
		private void Menu()
		{
			// Opens the main menu modally; its result is not acted on here.
			var frmmenu = new frmMenuPrincipal();
			var resultado = frmmenu.ShowDialog();
		}

		#endregion

		#region Buscas

		#region Pesquisar Cliente
		private void PesquisarCliente()
		{
			var frm = new frmCliente();

			// Only an accepted dialog changes anything; a sale is started first when none is open
			// so the customer has somewhere to go.
			if (frm.ShowDialog() == DialogResult.OK)
			{
				if (this.venda == null)
				{
					this.IniciarVenda();
				}

				this.venda.AlterarCliente(frm.ClienteSelecionado);

				this.PreencherNomeCliente();

				// A customer without CNPJ/CPF prompts for consumer data; only Yes opens the form,
				// while No and Cancel leave the customer as chosen.
				if (string.IsNullOrEmpty(frm.ClienteSelecionado.CNPJ_CPF))
				{
					if (XtraMessageBox.Show("Deseja informar os dados do consumidor?", "Atenção", MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Question) == DialogResult.Yes)
					{
						this.AbrirDadosCliente();
					}
				}
			}

			// Focus always returns to the code box, whether or not a customer was chosen.
			txtPROPR.Focus();
		}
		#endregion

		#region Pesquisar Produto
		private void PesquisarProduto()
		{
			var frm = new frmProduto();

			if (frm.ShowDialog() == DialogResult.OK)
			{
				// The ID is passed as a string, so the string overload runs and the ID goes
				// through the same scale-label, barcode and reference lookups as a typed code.
				this.BuscarProdutosPorCodigo(frm.ProdutoSelecionado.ID.ToString());
			}

			txtPROPR.Focus();
		}
		#endregion

		#region Abrir Dados do Cliente Para preechimento
		private void AbrirDadosCliente()
		{
			// The null-conditional reads let the form open with empty fields when no sale exists;
			// CidadeID falls back to 0.
			var dadosCliente = new frmDadosConsumidor
			{
				Nome = this.venda?.ClienteNome,
				CNPJ_CPF = this.venda?.ClienteCNPJCPF,
				RG_IE = this.venda?.ClienteIERG,
				Endereco = this.venda?.ClienteEndereco,
				Bairro = this.venda?.ClienteBairro,
				Numero = this.venda?.ClienteNumero,
				UF = this.venda?.ClienteUF,
				CidadeID = this.venda?.ClienteCidadeID ?? 0,
				CEP = this.venda?.ClienteCEP,
				TipoPessoa = this.venda?.ClienteTipoPessoa
			};

			// The using block disposes the dialog once its values have been copied.
			using (dadosCliente)
			{
				if (dadosCliente.ShowDialog() == DialogResult.OK)
				{
					if (this.venda == null)
					{
						this.IniciarVenda();
					}
					// The consumer is set as a Cliente with ID 0, built only from the dialog
					// fields, and the single name fills both NomeFantasia and RazaoSocial.
					this.venda.AlterarCliente(new Cliente()
					{
						ID = 0,
						NomeFantasia = dadosCliente.Nome,
						RazaoSocial = dadosCliente.Nome,
						CNPJ_CPF = dadosCliente.CNPJ_CPF,
						TipoPessoa = dadosCliente.TipoPessoa,
						Logradouro = dadosCliente.Endereco,
						Numero = dadosCliente.Numero,
						Bairro = dadosCliente.Bairro,
						UF = dadosCliente.UF,
						CidadeID = dadosCliente.CidadeID,
						IE_RG = dadosCliente.RG_IE,
						CEP = dadosCliente.CEP
					});

					this.PreencherNomeCliente();
				}
			}
		}
		#endregion

		#region Limpar Campos
		private void LimparCampos()
		{
			txtPROPR.Text = string.Empty;
			txtPROCOD.Text = string.Empty;
			txtPRONOM.Text = string.Empty;
			// The quantity box always goes back to 1 so the next code sells one unit unless a
			// quantity is typed.
			txtPROEM.Text = @"1";
		}
		#endregion

		#region Iniciar Venda
		private void IniciarVenda()
		{
			Conexao conn = Conexao.Inicializar(AppInfo.Local);

			try
			{
				// The transaction is committed only when both the new sale and the emitter start
				// succeed.
				MySqlTransaction transction = conn.Connection.BeginTransaction();

				try
				{
					this.venda = Venda.NovaVenda(AppInfo.Usuario.ID, AppInfo.MovimentoID);
					AppInfo.Emissor.IniciarVenda(this.venda, null);
					transction.Commit();
				}
				catch
				{
					// After the rollback, a sale that was created also has its venda row deleted
					// by ID on this connection; the field is then cleared and the exception
					// rethrown, so callers see the failure and keep no sale.
					transction.Rollback();
					if (this.venda != null)
					{
						using (MySqlCommand comm = conn.Connection.CreateCommand())
						{
							comm.CommandText = @"DELETE FROM venda WHERE ID = @id";
							comm.Parameters.AddWithValue("@id", this.venda.ID);
							comm.ExecuteNonQuery();
						}
					}
					this.venda = null;
					throw;
				}
			}
			finally
			{
				// The connection is disposed on every exit, success or rethrow.
				conn?.Dispose();
			}
		}
		#endregion

		#region Retornar Conexão
		private Conexao RetornarConexao()
		{
			// Opens the shared connection on first call and returns the same instance after that.
			if (this.conexao == null)
			{
				this.conexao = Conexao.Inicializar(AppInfo.Local);
			}

			return this.conexao;
		}
		#endregion

		#region Buscar Produtos por Codigo
		private void BuscarProdutosPorCodigo(char ClickBtn = '\0')
		{
			// Called from KeyPress, which fires before the typed character reaches the box, so a
			// letter or digit is appended to the current text: with "ARR" in the box, pressing O
			// searches "ARRO".
			string txtbox = txtPROPR.Text;

			if (ClickBtn != 0)
			{
				if (Char.IsLetterOrDigit(ClickBtn))
				{
					txtbox = txtbox + ClickBtn.ToString();
				}
			}

			// Backspace and '.' are not appended; if the box holds one character, that key would
			// empty it, so the search text becomes empty and the list is hidden.
			if (ClickBtn == 8 || ClickBtn == '.')
			{
				if (txtbox.Length == 1)
				{
					txtbox = string.Empty;
				}
			}
			if (!(string.IsNullOrEmpty(txtbox)))
			{
				using (MySqlCommand command = this.RetornarConexao().Connection.CreateCommand())
				{
					MySqlDataReader reader = null;
					try
					{
						command.CommandText = @"SELECT * FROM tb_produto WHERE ativo = 1 AND descricao LIKE @parameter";
						// The text is sent as a parameter value wrapped in %, so it matches
						// anywhere in the description of an active product.
						MySqlParameter descParameter = command.Parameters.AddWithValue("@parameter", "%" + txtbox + "%");

						reader = command.ExecuteReader();
						// Only ID, Descricao and ValorVenda are read into each Produto, and that
						// list becomes the data source of the floating search grid.
						List<Produto> Produtos = new List<Produto>();
						while (reader.Read())
						{
							var produto = new Produto();
							produto.ID = Convert.ToInt32(reader["ID"]);
							produto.Descricao = Convert.ToString(reader["Descricao"]);
							produto.ValorVenda = Convert.ToDecimal(reader["valorvenda"]);
							Produtos.Add(produto);
						}
						this.gridControlItensVenda.DataSource = Produtos;
					}
					finally
					{
						if (reader != null) reader.Close();
					}
				}
				gridControlItensVenda.Visible = true;
			}
			else
			{
				gridControlItensVenda.Visible = false;
			}
		}
		#endregion

		#region Evento do Form

		private void frmPrincipal_Activated(object sender, EventArgs e)
		{
			// Runs on every activation, including return from the modal dialogs, so focus goes
			// back to the code box and the search list is raised again.
			txtPROPR.Focus();

			gridControlItensVenda.Parent = this;
			gridControlItensVenda.BringToFront();

			DataGridViewCellStyle style = new DataGridViewCellStyle();
			style.Alignment = DataGridViewContentAlignment.MiddleCenter;
			cpfPROUN.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight;
			cpfPROPR.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight;
			cpfPROEM.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight;
			cpfPROEAN.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight;

			metroGridProdutos.Refresh();
			metroGridProdutos.Update();

			// Shows "Produção" or "Homologação" from the configured fiscal environment.
			lblHoraConteudo.Text = AppInfo.Configuracao.TipoAmbiente == DFe.Classes.Flags.TipoAmbiente.Producao ? "Produção" : "Homologação";
		}

		private void panel10_MouseClick(object sender, EventArgs e)
		{
			PreencherHorarioPagina();
		}

		private bool ValidarCodigoBalanca(string strCodigo)
		{
			// A label counts only when a prefix above zero is configured, the first character
			// equals that prefix written as text and the code has exactly 13 characters, e.g.
			// prefix 2 and "2001230004500".
			if (AppInfo.Configuracao.BalancaPrefixo > 0)
			{
				if (AppInfo.Configuracao.BalancaPrefixo.ToString() != strCodigo.Substring(0, 1))
				{
					return false;
				}
				else
				{
					return strCodigo.Length == 13;
				}
			}

			return false;
		}

		private Produto ObterProdutoBalanca(string strCodigo)
		{
			Produto produto = null;
			int codigo = 0;
			string textCodigo = "";

			if (strCodigo.Length < 13)
			{
				throw new Exception("Código inválido.");
			}

			// Layout traced from the substrings: character 0 is the prefix, characters 1 to 6 the
			// code field and 7 to 12 the value. With BalancaTamanhoCodigo 1, "2001230004500" gives
			// field "001230", keeps its first 5 characters "00123", and codigo 123.
			textCodigo = strCodigo.Substring(1, 6).ToString();
			textCodigo = textCodigo.Substring(0, 6 - AppInfo.Configuracao.BalancaTamanhoCodigo);

			string valorVenda = strCodigo.Substring(7, 6);

			// A non-numeric code leaves codigo at 0, since TryParse sets its out value to 0 on
			// failure.
			bool isNumero = int.TryParse(textCodigo, out codigo);

			// Busca produto pelo código

			if (AppInfo.Configuracao.BalancaOrigemCodigo == "ID" || AppInfo.Configuracao.BalancaOrigemCodigo == "REF ALT. CODIGO")
			{
				produto = Produto.LocalizarPorID(codigo);
				if (produto != null)
					return produto;
				if (AppInfo.Configuracao.BalancaOrigemCodigo == "ID")
				{
					return produto; // retorna nulo
				}
				else
				{
					if (AppInfo.Configuracao.BalancaOrigemCodigo == "REF ALT. CODIGO")
					{
						produto = Produto.LocalizarPorReferencia(textCodigo);
						return produto;
					}
				}
			}
			else
			{
				if (AppInfo.Configuracao.BalancaOrigemCodigo == "REF" || AppInfo.Configuracao.BalancaOrigemCodigo == "CODIGO")
				{
					produto = Produto.LocalizarPorReferencia(textCodigo);
					if (produto != null)
						return produto;
					if (AppInfo.Configuracao.BalancaOrigemCodigo == "REF")
					{
						return null; // retorna nulo
					}
					else
					{
						produto = Produto.LocalizarPorID(codigo);
						return produto;
					}
				}
			}

			return produto;
		}

		#region Venda de Itens
		/// <summary>
		/// Reopens the last sale of this movement and operator left with status ABERTO, so a sale
		/// interrupted by a restart goes on where it stopped.
		/// </summary>
		private void CarregarUltimaVenda()
		{
			using (Conexao conn = Conexao.Inicializar(AppInfo.Local))
			{
				// ExecuteScalar with int? yields null when no open sale matches, so nothing is
				// reopened then.
				var vendaID = conn.Connection.ExecuteScalar<int?>(@"SELECT ID FROM venda WHERE Status = @status AND MovimentoID = @movimento AND UsuarioID = @usuario ORDER BY ID DESC LIMIT 1",
					new { status = "ABERTO", movimento = AppInfo.MovimentoID, usuario = AppInfo.Usuario.ID });

				if (vendaID.HasValue)
				{
					this.InicioVenda(vendaID.Value);
				}
			}
		}

		private void AdicionarVendaItemNoGridView(VendaItem item)
		{
			// Cancelled items never reach the grid, which is why CancelarItem rebuilds it to drop
			// them.
			if (item.Cancelado) return;

			// Cell order matches the grid columns: sequence, description, unit, unit price,
			// quantity to three decimals, then code.
			metroGridProdutos.Rows.Add(item.Sequencia, item.Descricao, item.Unidade, item.ValorUnitario.ToString("0.#0"), item.Quantidade.ToString("0.000"), item.Codigo);
			// The footer boxes show the last item added, its net value and "quantity x price".
			txtPROCOD.Text = item.Codigo;
			txtPRONOM.Text = item.Descricao;
			lblTotalFotter.Text = item.ValorLiquido.ToString("0.#0");
			lblQuantidadeItensFotter.Text = $@"{item.Quantidade:0.000} x {item.ValorUnitario:0.#0}";
		}

		/// <summary>
		/// Looks a code up as a scale label first, then as a barcode, then as a product ID or
		/// reference, and sells the product found. "3*789..." sells 3 units.
		/// </summary>
		private void BuscarProdutosPorCodigo(string codigo)
		{
			decimal quantidade = 1;
			// A '*' after at least one character splits the quantity from the code; a leading '*'
			// is kept as part of the code.
			int posicao = codigo.IndexOf('*');

			if (posicao > 0)
			{
				// A prefix that does not parse leaves quantidade at 0, so VenderProduto answers
				// "Quantidade inválida" and nothing is sold.
				decimal.TryParse(codigo.Substring(0, posicao), out quantidade);
				codigo = codigo.Substring(posicao + 1).Trim();
			}

			if (string.IsNullOrEmpty(codigo)) return;

			Produto produto;
			if (this.ValidarCodigoBalanca(codigo))
			{
				produto = this.ObterProdutoBalanca(codigo);
				// The last six digits of a scale label carry the weight in grams or the price
				// in cents, as the scale is set to print.
				decimal valorEtiqueta = Convert.ToDecimal(codigo.Substring(7, 6));
				if (produto != null)
					quantidade = AppInfo.Configuracao.BalancaTipoCaptura == "PESO" || produto.ValorVenda <= 0 ? valorEtiqueta / 1000m : Math.Round(valorEtiqueta / 100m / produto.ValorVenda, 3);
			}
			else
			{
				// Codes that are not scale labels try the barcode first and fall back to the
				// product reference.
				produto = Produto.LocalizarPorCodigoBarra(codigo) ?? Produto.LocalizarPorReferencia(codigo);
			}

			if (produto == null)
			{
				// A missing product reports the code and empties the box, so the next scan starts
				// clean.
				lblTotal.Text = $@"Produto {codigo} não encontrado.";
				txtPROPR.Text = string.Empty;
				return;
			}

			this.VenderProduto(produto, quantidade);
		}

		/// <summary>
		/// Adds a product to the sale: the emitter checks the item first, then its vendaitem row is
		/// written and the sale totals are summed again from the items not cancelled.
		/// </summary>
		private void VenderProduto(Produto produto, decimal quantidade)
		{
			// Zero or negative quantities stop here, before any sale is started.
			if (quantidade <= 0)
			{
				lblTotal.Text = "Quantidade inválida.";
				return;
			}

			if (this.venda == null)
			{
				this.IniciarVenda();
			}

			// The gross value is quantity times price passed through Util.Valor, and the net value
			// starts equal to it.
			decimal valorBruto = Util.Valor(quantidade * produto.ValorVenda, 2, false);
			var item = new VendaItem
			{
				VendaID = this.venda.ID,
				ProdutoID = produto.ID,
				Codigo = string.IsNullOrEmpty(produto.CodigoBarra) ? produto.ID.ToString() : produto.CodigoBarra,
				Descricao = produto.Descricao,
				Unidade = produto.Unidade,
				Quantidade = quantidade,
				ValorUnitario = produto.ValorVenda,
				ValorBruto = valorBruto,
				ValorLiquido = valorBruto,
				CST = produto.CST,
				CFOP = produto.CFOP,
				NCM = produto.NCM,
				CEST = produto.CEST,
				AliquotaECF = produto.AliquotaECF,
				AliquotaICMS = produto.AliquotaICMS,
				TribImportado = Util.Valor(valorBruto * produto.NCM_ImpostoExterior / 100m),
				TribFederal = Util.Valor(valorBruto * produto.NCM_ImpostoFederal / 100m),
				TribEstadual = Util.Valor(valorBruto * produto.NCM_ImpostoEstadual / 100m),
				TribMunicipal = Util.Valor(valorBruto * produto.NCM_ImpostoMunicipal / 100m)
			};
			item.TotalTributos = item.TribImportado + item.TribFederal + item.TribEstadual + item.TribMunicipal;

			using (Conexao conn = Conexao.Inicializar(AppInfo.Local))
			{
				// The next sequence is one past the highest in this sale, 1 for the first item;
				// Dapper takes @VendaID from the item's property.
				item.Sequencia = conn.Connection.ExecuteScalar<int>("SELECT IFNULL(MAX(Sequencia), 0) + 1 FROM vendaitem WHERE VendaID = @VendaID", item);

				// When the emitter refuses the item, the method returns before the INSERT, so
				// nothing is written and the grid and totals stay as they were.
				if (!AppInfo.Emissor.VenderItem(item)) return;

				conn.Connection.Execute(@"INSERT INTO vendaitem (VendaID, ProdutoID, Sequencia, Codigo, Descricao, Unidade, Quantidade, ValorUnitario, ValorBruto, ValorDesconto, DescontoVenda, AcrescimoVenda, ValorLiquido, Cancelado, BaseICMS, AliquotaICMS, ValorICMS, BasePIS, AliquotaPIS, ValorPIS, BaseCOFINS, AliquotaCOFINS, ValorCOFINS, CST, CFOP, NCM, CEST, TribImportado, TribFederal, TribEstadual, TribMunicipal, TotalTributos)
					VALUES (@VendaID, @ProdutoID, @Sequencia, @Codigo, @Descricao, @Unidade, @Quantidade, @ValorUnitario, @ValorBruto, @ValorDesconto, @DescontoVenda, @AcrescimoVenda, @ValorLiquido, @Cancelado, @BaseICMS, @AliquotaICMS, @ValorICMS, @BasePIS, @AliquotaPIS, @ValorPIS, @BaseCOFINS, @AliquotaCOFINS, @ValorCOFINS, @CST, @CFOP, @NCM, @CEST, @TribImportado, @TribFederal, @TribEstadual, @TribMunicipal, @TotalTributos)", item);
				// LAST_INSERT_ID is kept per connection, so it must run on the same connection as
				// the INSERT above.
				item.ID = conn.Connection.ExecuteScalar<int>("SELECT LAST_INSERT_ID()");
				// Totals are recomputed in the database by the cancellation form's helper, then
				// read back into the sale in memory before being shown.
				frmCancelamentoItem.RecalcularTotais(conn, this.venda.ID);
			}

			this.venda.RecarregarValoresVenda();
			this.AdicionarVendaItemNoGridView(item);
			label3.Text = this.venda.ValorLiquido.ToString("0.#0");
			lblTotal.Text = "Clique em F7 para fechar o cupom";
			txtPROPR.Text = string.Empty;
			txtPROEM.Text = @"1";
			gridControlItensVenda.Visible = false;
			txtPROPR.Focus();
		}

		private void VenderProdutoDaLista()
		{
			// The search list holds only ID, description and price, so the product is loaded whole
			// for the emitter's checks.
			if (gridViewCPI.GetFocusedRow() is Produto encontrado)
			{
				decimal quantidade;
				var produto = Produto.LocalizarPorID(encontrado.ID);
				if (produto != null)
					this.VenderProduto(produto, decimal.TryParse(txtPROEM.Text, out quantidade) ? quantidade : 1);
			}
		}

		/// <summary>
		/// Hands the update of program <paramref name="programa"/> to the updater beside the
		/// executable and closes the PDV so its files can be replaced.
		/// </summary>
		private void AtualizarVersao(int programa)
		{
			string atualizador = System.IO.Path.Combine(Application.StartupPath, "Atualizador.exe");

			if (!System.IO.File.Exists(atualizador))
			{
				Util.Mensagem("Atualizador não localizado. A atualização não foi realizada.");
				return;
			}

			// The program number is the updater's only argument; the PDV exits right after
			// starting it.
			System.Diagnostics.Process.Start(atualizador, programa.ToString());
			Application.Exit();
		}
		#endregion

		#region Eventos da Tela
		private void FrmPrincipal_Load(object sender, EventArgs e)
		{
			// The Activated handler is attached here, so only activations after the form loads run
			// it.
			this.Activated += this.frmPrincipal_Activated;
			// The timer's ticks keep the clock labels current.
			timer1.Start();
			this.AtualizarSistema();
		}

		private void timer1_Tick(object sender, EventArgs e)
		{
			this.PreencherHorarioPagina();
		}

		private void FrmPrincipal_KeyDown(object sender, KeyEventArgs e)
		{
			// Only the listed keys are marked handled; any other key returns early and keeps its
			// normal processing.
			switch (e.KeyCode)
			{
				case Keys.F3: this.CancelarVenda(); break;
				case Keys.F4: this.CancelarItem(); break;
				case Keys.F7: this.AbrirPagamento(); break;
				case Keys.F8: this.PesquisarProduto(); break;
				// F9 and F10 reuse the button handlers, passing on the key event arguments as
				// plain EventArgs.
				case Keys.F9: btnSuprimento_Click(sender, e); break;
				case Keys.F10: btnSangria_Click(sender, e); break;
				case Keys.F12: this.Menu(); break;
				default: return;
			}

			e.Handled = true;
		}

		private void btnSair_Click(object sender, EventArgs e) => this.Menu();

		private void btnInfo_Click(object sender, EventArgs e) => this.PesquisarProduto();

		private void btnFechar_Click(object sender, EventArgs e) => this.AbrirPagamento();

		private void btnSuprimento_Click(object sender, EventArgs e)
		{
			using (var frm = new frmSuprimentoSangria("Suprimento")) frm.ShowDialog();
		}

		private void btnSangria_Click(object sender, EventArgs e)
		{
			using (var frm = new frmSuprimentoSangria("Sangria")) frm.ShowDialog();
		}

		private void btnCancelarItem_Click(object sender, EventArgs e) => this.CancelarItem();

		private void btnCancelarVenda_Click(object sender, EventArgs e) => this.CancelarVenda();

		/// <summary>
		/// The product column takes whatever width the other columns leave.
		/// </summary>
		private void MetroGridProdutos_Resize(object sender, EventArgs e)
		{
			// Example: other columns totalling 500 in a 900-wide client area leave 400; a narrower
			// grid still gets at least 100.
			int outras = cpfPROCOD.Width + cpfPROEM.Width + cpfPROPR.Width + cpfPROUN.Width + cpfPROEAN.Width;
			cpfPRONOM.Width = Math.Max(100, metroGridProdutos.ClientSize.Width - outras);
		}

		private void GridViewCPI_DoubleClick(object sender, EventArgs e) => this.VenderProdutoDaLista();

		private void GridViewCPI_KeyDown(object sender, KeyEventArgs e)
		{
			// Enter sells the highlighted product; Escape hides the list and returns to the code
			// box.
			if (e.KeyCode == Keys.Enter)
				this.VenderProdutoDaLista();
			else if (e.KeyCode == Keys.Escape)
			{
				gridControlItensVenda.Visible = false;
				txtPROPR.Focus();
			}
		}

		private void TxtPRONOM_KeyDown(object sender, KeyEventArgs e)
		{
			// Down arrow moves into the search list only while it is visible.
			if (e.KeyCode == Keys.Down && gridControlItensVenda.Visible)
				gridControlItensVenda.Focus();
		}

		private void TxtProdutoQuantidade_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Down && gridControlItensVenda.Visible)
			{
				gridControlItensVenda.Focus();
			}
			else if (e.KeyCode == Keys.Enter)
			{
				// Suppressing the key press keeps Enter out of the box and away from the KeyPress
				// handler.
				e.SuppressKeyPress = true;
				// With the list open, Enter sells the highlighted product; otherwise the box text
				// goes through the code lookup, including any "3*" quantity.
				if (gridControlItensVenda.Visible)
					this.VenderProdutoDaLista();
				else
					this.BuscarProdutosPorCodigo(txtPROPR.Text.Trim());
			}
			else if (e.KeyCode == Keys.Escape)
			{
				this.LimparCampos();
				gridControlItensVenda.Visible = false;
			}
		}

		/// <summary>
		/// Letters search the products by description; a code of digits waits for Enter.
		/// </summary>
		private void TxtProdutoQuantidade_KeyPress(object sender, KeyPressEventArgs e)
		{
			// Digits and '*' start no search, so a scanned code waits for Enter; backspace
			// refreshes the search only while the list is visible.
			if (char.IsLetter(e.KeyChar) || (e.KeyChar == 8 && gridControlItensVenda.Visible))
				this.BuscarProdutosPorCodigo(e.KeyChar);
		}

		/// <summary>
		/// "3*" typed before a code shows 3 as the quantity.
		/// </summary>
		private void TxtProdutoQuantidade_KeyUp(object sender, KeyEventArgs e)
		{
			// KeyUp runs after the text changes, so "3*789" shows 3 in the quantity box, and text
			// without a '*' after the first character shows 1.
			int posicao = txtPROPR.Text.IndexOf('*');
			txtPROEM.Text = posicao > 0 ? txtPROPR.Text.Substring(0, posicao) : @"1";

			// An emptied box hides the search list even when the last key started no search.
			if (txtPROPR.Text.Length == 0)
				gridControlItensVenda.Visible = false;
		}
		#endregion
		#endregion
		#endregion
		#endregion
	}
}
