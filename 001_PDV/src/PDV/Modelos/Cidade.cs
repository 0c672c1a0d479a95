using MySql.Data.MySqlClient;

using System;
using System.Collections.Generic;
using System.Linq;

namespace PDV.Modelos {
    /// <summary>
    /// Cidade cadastrada
    /// </summary>
    public class Cidade {
        /// <summary>
        /// ID interno do cidade
        /// </summary>
        public int ID { get; set; }

        /// <summary>
        /// O nome do cidade
        /// </summary>
        public string Nome { get; set; }

        /// <summary>
        /// Codigo IBGE da cidade
        /// </summary>
        public int CodigoIBGE { get; set; }

        /// <summary>
        /// UF da cidade
        /// </summary>
        public string UF { get; set; }

        public Cidade() { }

        private static Cidade CarregarDataReader(MySqlDataReader dr) {
            return new Cidade() {
                ID = Convert.ToInt32(dr["ID_CIDADE"]),
                Nome = Convert.ToString(dr["NOME_CIDADE"]),
                CodigoIBGE = (dr["CIDADE_CODIGO_IBGE"] is DBNull ? 0 : Convert.ToInt32(dr["CIDADE_CODIGO_IBGE"])),
                UF = Convert.ToString(dr["UF"]),
            };
        }

        /// <summary>
        /// Carrega a cidade
        /// </summary>
        /// <param name="id">id da cidade</param>
        /// <returns>a cidade encontrada ou null</returns>
        public static Cidade CarregarCidade(int id) {
            // monta a lista de cidades
            List<Cidade> lstCidades = CarregarCidades(String.Format("WHERE ID_CIDADE = {0}", id));
            if (lstCidades.Count > 0) {
                return lstCidades.FirstOrDefault();
            }
            return null;
        }

        /// <summary>
        /// Carrega as cidades
        /// </summary>
        /// <param name="filtro">Filtro para SQL para usar</param>
        /// <returns>lista com os registros</returns>
        public static List<Cidade> CarregarCidades(string filtro) {
            // monta a lista de cidades
            List<Cidade> lstCidades = new List<Cidade>();

            // inicializa a conexao
            using (Conexao c = Conexao.Inicializar(AppInfo.Local)) {
                // cria o comando na conexao
                using (MySqlCommand cmd = c.Connection.CreateCommand()) {
                    // recupera as cidades no banco de dados
                    cmd.CommandText = "select cidade.ID_CIDADE, cidade.NOME_CIDADE, uf.UF, cidade.CIDADE_CODIGO_IBGE from cidade inner join uf on uf.ID_UF = cidade.ID_UF ";
                    // caso tenha se passado um condicional na consulta
                    if (!string.IsNullOrEmpty(filtro)) {
                        // insere o condicional
                        cmd.CommandText += "\n" + filtro;
                    }

                    // carrega o mysql data reader
                    using (MySqlDataReader dr = cmd.ExecuteReader()) {
                        // enquanto tiver dados a ser lido
                        while (dr.Read()) {
                            lstCidades.Add(CarregarDataReader(dr));
                        }
                    }
                }
            }

            return lstCidades;
        }
    }
}
