/*
 * Reads the first PARAMETROS row from the local database. When its PDV_ATUALIZACAO flag is "V", it
 * shows the pending version, the program id and the checkout stamp for confirmation, and only on
 * OK passes the program id to AtualizarVersao.
 */
using System;
using MySql.Data.MySqlClient;
using System.Windows.Forms;

namespace PDV
{
	public partial class frmPrincipal
	{
		/// <summary>
		/// Método responsável por validar a versão do sistema
		/// verificando se há atualização
		/// </summary>
		private void AtualizarSistema()
		{
			#region Inicio do método
			using (Conexao c = Conexao.Inicializar(AppInfo.Local))
			{
				using (MySqlCommand cmd = c.Connection.CreateCommand())
				{
					cmd.CommandText = "select * from PARAMETROS LIMIT 1;";
					MySqlDataReader dr = cmd.ExecuteReader();
					if (dr.Read())
					{
						// Any other flag value, or no row at all, ends the method without a
						// prompt.
						if (dr["PDV_ATUALIZACAO"].ToString() == "V")
						{
							DateTime checkoutAt = Convert.ToDateTime(dr["CHECKOUT_AT"]);
							decimal versao = Convert.ToDecimal(dr["_VERSAO"]);
							int programa = Convert.ToInt32(dr["ID_VERSAO_SISTEMA"]);
							string CheckoutAt = string.Concat(checkoutAt.ToString("dd/MM/yyyy HH:mm:ss"), " - ", dr["CHECKOUT_BY"]);
							// "n4" gives four decimals in the current culture, so 1.5 shows as
							// 1.5000.
							string Versao = versao.ToString("n4");
							string Programa = programa.ToString();
							string Mensagem = $@"Existe uma atualização pendente.{Environment.NewLine}Versão do Programa: {Programa}.{Environment.NewLine}Atualização sera feito{Environment.NewLine}checkout - {CheckoutAt}{Environment.NewLine}Versão - {Versao}";
							if (Util.ConfirmarOperacao(Mensagem) == DialogResult.OK)
							{
								// Runs while the connection and reader are still open.
								this.AtualizarVersao(programa);
							}
						}
					}
				}
			}
			#endregion
		}
	}
}
