using DFe.Utils;
using MySql.Data.MySqlClient;
using NFe.Classes;
using NFe.Utils;
using PDV.Funcoes.NFe;


namespace PDV.Modelos
{
	/// <summary>
	/// Holds no state and has no members yet.
	/// </summary>
	public class NotaFiscal
	{
		public NotaFiscal()
		{

		}
	}
}
