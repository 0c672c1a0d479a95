/*
 * Looks up one NCM code in the server database and returns its description and the four tax
 * values: imported, federal, state and municipal.
 */
using MySql.Data.MySqlClient;
using System;

namespace PDV.Modelos
{
    public class NCM
    {
        public NCM()
        {

        }

        public string CodigoNCM { get; set; }
        public string Descricao { get; set; }
        public decimal TribImportado { get; set; }
        public decimal TribFederal { get; set; }
        public decimal TribEstadual { get; set; }
        public decimal TribMunicipal { get; set; }



        /// <summary>
        /// Returns null when the query gives no row; otherwise only the first row is read.
        /// </summary>
        public static NCM CarregarPorNCM(string NCM)
        {
            NCM Resultado = null;

            using (Conexao conn = Conexao.Inicializar(AppInfo.Servidor))
                using (MySqlCommand cmd = conn.Connection.CreateCommand())
                {
                    // Because the filter uses LIKE, any % or _ in the argument acts as a wildcard.
                    // The second SELECT also returns the row that the matched code names in
                    // NCM_EX_NBM_ANTERIOR. UNION drops duplicate rows, but it has no ORDER BY, so
                    // which row is read first is not fixed by the query.
                    cmd.CommandText = @"SELECT p.CodigoNCM
	, p.Descricao
	, p.TribImportado
	, p.TribFederal
	, p.TribEstadual
	, p.TribMunicipal 
FROM ncm p
WHERE CodigoNCM like  @NCM
UNION
SELECT p.CodigoNCM
	, p.Descricao
	, p.TribImportado
	, p.TribFederal
	, p.TribEstadual
	, p.TribMunicipal 
FROM ncm p
WHERE CodigoNCM = (SELECT NCM_EX_NBM_ANTERIOR FROM ncm WHERE CodigoNCM LIKE @NCM);";

					cmd.Parameters.AddWithValue("@NCM", NCM);
					MySqlDataReader dataReader = cmd.ExecuteReader();

                    if (dataReader.Read())
                    {
                        Resultado = new NCM();
                        Resultado.CodigoNCM = Convert.ToString(dataReader["CodigoNCM"]);
                        Resultado.Descricao = Convert.ToString(dataReader["Descricao"]);
                        Resultado.TribImportado = Convert.ToDecimal(dataReader["TribImportado"]);
                        Resultado.TribFederal = Convert.ToDecimal(dataReader["TribFederal"]);
                        Resultado.TribEstadual = Convert.ToDecimal(dataReader["TribEstadual"]);
                        Resultado.TribMunicipal = Convert.ToDecimal(dataReader["TribMunicipal"]);
                    }
                }

            return Resultado;
        }
    }
}
