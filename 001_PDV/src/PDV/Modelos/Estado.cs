/*
 * Models a state with a name, UF code and IBS rate, and loads one from the local database's estado
 * table by UF. The loader builds the object from the reader's current row through a shared row
 * mapper.
 */
using System;
using MySql.Data.MySqlClient;

namespace PDV.Modelos
{
    public class Estado
    {
        private int vID;
        private string vNome;
        private string vUF;
        private decimal vAliquotaIBS;

        public Estado()
        {
        }

        public int ID { get => vID; set => vID = value; }
        public string Nome { get => vNome; set => vNome = value; }
        public string UF { get => vUF; set => vUF = value; }
        public decimal AliquotaIBS { get => vAliquotaIBS; set => vAliquotaIBS = value; }

        /// <summary>
        /// Reads columns by name from the reader's current row. Convert.ToString turns a database
        /// null in nome or uf into an empty string.
        /// </summary>
        private static Estado MapRow(MySqlDataReader reader)
        {
            return new Estado
            {
                ID = Convert.ToInt32(reader["ID"]),
                Nome = Convert.ToString(reader["nome"]),
                UF = Convert.ToString(reader["uf"]),
                AliquotaIBS = Convert.ToDecimal(reader["aliquota_ibs"])
            };
        }

        /// <summary>
        /// Returns null when no row matches. If several rows share the UF, the last one read is
        /// returned, because each loop pass overwrites result.
        /// </summary>
        public static Estado CarregarEstadoPorUF(string uf)
        {
            Estado result = null;
            string where = "uf = @uf";
            using (Conexao oConexao = Conexao.Inicializar(AppInfo.Local))
            {
                using (MySqlCommand oSQL = oConexao.Connection.CreateCommand())
                {
                    oSQL.CommandText = "SELECT * FROM estado";
                    if (!string.IsNullOrEmpty(where))
                    {
                        oSQL.CommandText += (" WHERE " + where);
                        // A null UF is sent as an empty string, so it matches only rows whose uf
                        // is empty.
                        oSQL.Parameters.AddWithValue("@uf", uf ?? string.Empty);
                    }

                    using (MySqlDataReader reader = oSQL.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            result = MapRow(reader);
                        }
                    }
                }
            }

            return result;
        }
    }
}
