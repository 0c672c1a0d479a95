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

namespace PDV.Funcoes.NFe
{
	// NF-e helper functions; NotaFiscal imports this namespace, nothing in it is used yet.
}
