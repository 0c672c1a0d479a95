/*
 * Loads rows of the pdv_terminal table into Terminal objects. CarregarTerminal turns a text code
 * into an int and passes a WHERE clause to CarregarTerminais. CarregarTerminais opens a connection
 * through Conexao.Inicializar(PDV.AppInfo.Local), runs SQL_SELECT plus any filter, and builds one
 * Terminal per row through CarregarTerminalFromReader. Each call opens and disposes its own
 * connection, so calls share no state.
 */
using MySql.Data.MySqlClient;
using System;
using System.Collections.Generic;

namespace PDV.Modelos
{
    public class Terminal
    {
        #region Propriedades

        public int ID
        {
            get;
            set;
        }

        public string Descricao
        {
            get;
            set;
        }
        public string ModoTrabalhoFiscal
        {
            get;
            set;
        }
        public int NFCeSerie
        {
            get;
            set;
        }

        public int NFCeUltimoNumero
        {
            get;
            set;
        }

        #endregion Propriedades

        #region Construtor

        public Terminal()
        {
        }

        #endregion Construtor

        #region Métodos Gerais

        public override string ToString()
        {
            // A Terminal converted to text shows its description, or null if Descricao was never
            // set.
            return Descricao;
        }

        #endregion Métodos Gerais

        #region Métodos Estáticos

        #region CarregarTerminal

        /// <summary>
        /// Reads the current row by the column names in SQL_SELECT. A NULL nfce_serie or
        /// nfce_ultimo_numero becomes 0, while id and the two text columns are converted directly.
        /// </summary>
        private static Terminal CarregarTerminalFromReader(MySqlDataReader dr)
        {
            return new Terminal
            {
                ID = Convert.ToInt32(dr["id"]),
                Descricao = Convert.ToString(dr["descricao"]),
                ModoTrabalhoFiscal = Convert.ToString(dr["modo_trabalho_fiscal"]),
                NFCeSerie = (dr["nfce_serie"] is DBNull) ? 0 : Convert.ToInt32(dr["nfce_serie"]),
                NFCeUltimoNumero = (dr["nfce_ultimo_numero"] is DBNull) ? 0 : Convert.ToInt32(dr["nfce_ultimo_numero"])
            };
        }

        /// <summary>
        /// Returns null when codigo is not an integer (for example "7a" or null) or when no row has
        /// that id. Otherwise it returns the first match, so "7" queries with "WHERE id = 7".
        /// </summary>
        public static Terminal CarregarTerminal(string codigo)
        {
            int id;
            if (!int.TryParse(codigo, out id))
                return null;

            var terminais = CarregarTerminais(string.Format(@"WHERE id = {0}", id));

            if (terminais.Count > 0)
                return terminais[0];

            return null;
        }

        #endregion CarregarTerminal

        #region CarregarTerminais

        /// <summary>
        /// The column names here must match those read in CarregarTerminalFromReader.
        /// </summary>
        const string SQL_SELECT = @"SELECT id, descricao, modo_trabalho_fiscal, nfce_serie, nfce_ultimo_numero
                                        FROM pdv_terminal";

        /// <summary>
        /// The filter is added word for word after one space, so it must be a whole clause with its
        /// keyword. For example, "WHERE id = 3" gives "... FROM pdv_terminal WHERE id = 3", while
        /// an empty or null filter returns every row.
        /// </summary>
        public static List<Terminal> CarregarTerminais(string filtro = "")
        {

            var lst = new List<Terminal>();
            using (Conexao cn = Conexao.Inicializar(PDV.AppInfo.Local))
            {
                using (var cmd = cn.Connection.CreateCommand())
                {
                    cmd.CommandText = SQL_SELECT;

                    if (!string.IsNullOrEmpty(filtro))
                        cmd.CommandText += " " + filtro;

                    using (var dr = cmd.ExecuteReader())
                    {

                        while (dr.Read())
                            lst.Add(CarregarTerminalFromReader(dr));

                    }

                }

            }

            return lst;
        }

        #endregion CarregarTerminais

        #endregion Métodos Estáticos
    }
}
