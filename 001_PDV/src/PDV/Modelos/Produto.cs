/*
 * Maps rows of the produto table to Produto objects through one shared query. SELECT_BASE builds a
 * select of the active products plus a PercentualDesconto column taken from the linked promotion
 * when it applies today. Each lookup method appends its own condition to that text, runs it on its
 * own connection, and turns rows into objects with PopularPorReader. The list method returns every
 * matching row, while the single lookups return the first row read or null.
 */
using MySql.Data.MySqlClient;
using System;
using System.Collections.Generic;

namespace PDV.Modelos
{
    public class Produto
    {
        public int ID { get; set; }
        public string CodigoBarra { get; set; }
        public string Descricao { get; set; }
        public decimal ValorVenda { get; set; }
        public bool Inativo { get; set; }
        public string NCM { get; set; }
        public string CST { get; set; }
        public string CFOP { get; set; }
        public string Unidade { get; set; }
        public int Origem { get; set; }
        public decimal AliquotaICMS { get; set; }

        public int ModalidadeBC { get; set; }
        public int ModalidadeBCST { get; set; }
        public string CST_PIS { get; set; }
        public string CST_COFINS { get; set; }
        public bool ForcarDefinirPreco { get; set; }
        public string AliquotaECF { get; set; }
        public string CEST { get; set; }
        public string CodigoReferencia { get; set; }

        public decimal NCM_ImpostoExterior { get; set; }
        public decimal NCM_ImpostoFederal { get; set; }
        public decimal NCM_ImpostoEstadual { get; set; }
        public decimal NCM_ImpostoMunicipal { get; set; }



        public Produto()
        {
        }

        /// <summary>
        /// Reads each column by name from the reader's current row, so Read() must already have
        /// returned true. Convert.ToString turns a database NULL into an empty string, but
        /// Convert.ToInt32, ToDecimal and ToBoolean throw on NULL, so those columns must hold
        /// values.
        /// </summary>
        private static Produto PopularPorReader(MySqlDataReader reader)
        {
            return new Produto()
            {
                ID = Convert.ToInt32(reader["ID"]),
                CodigoBarra = Convert.ToString(reader["CodigoBarra"]),
                Descricao = Convert.ToString(reader["Descricao"]),
                ValorVenda = Convert.ToDecimal(reader["ValorVenda"]),
                NCM = Convert.ToString(reader["NCM"]),
                CFOP = Convert.ToString(reader["CFOP"]),
                Unidade = Convert.ToString(reader["Unidade"]),
                CST = Convert.ToString(reader["CST"]),
                Origem = Convert.ToInt32(reader["Origem"]),
                ModalidadeBC = Convert.ToInt32(reader["ModalidadeBC"]),
                ModalidadeBCST = Convert.ToInt32(reader["ModalidadeBCST"]),
                CST_PIS = Convert.ToString(reader["CST_PIS"]),
                CST_COFINS = Convert.ToString(reader["CST_COFINS"]),
                ForcarDefinirPreco = Convert.ToBoolean(reader["ForcarDefinirPreco"]),
                AliquotaECF = Convert.ToString(reader["AliquotaECF"]),
                CEST = Convert.ToString(reader["CEST"]),
                CodigoReferencia = Convert.ToString(reader["CodigoReferencia"]),
                NCM_ImpostoExterior = reader["NCM_ImpostoExterior"].ToDecimal(),
                NCM_ImpostoFederal = reader["NCM_ImpostoFederal"].ToDecimal(),
                NCM_ImpostoEstadual = reader["NCM_ImpostoEstadual"].ToDecimal(),
                NCM_ImpostoMunicipal = reader["NCM_ImpostoMunicipal"].ToDecimal(),
                Inativo = reader["Inativo"].ToBool()
            };
        }

        /// <summary>
        /// Gives today's day as .NET counts it, from Sunday 0 to Saturday 6.
        /// </summary>
        private static int DiaDaSemana()
        {
            return (int)DateTime.Today.DayOfWeek;
        }

        /// <summary>
        /// Every product query starts from this text. It already ends in a where clause on
        /// p.inativo = 0, so callers extend it with " and ..." conditions and inactive products are
        /// never returned.
        /// </summary>
        private static string SELECT_BASE()
        {
            // The subquery yields the discount of the promotion in promocaoItemID only when that
            // promotion is active, today lies between its dates, and today's number appears in one
            // of its day columns. MySQL weekday() gives 0 for Monday, so +1 makes Monday 1 and
            // Sunday 7; a Wednesday yields 3. With no such promotion, ifnull gives 0.
            return string.Format(@"
                        select P.*,     
                         ifnull(
                         (
                           select PR.PercentualDesconto 
                           from promocao PR 
                           where
	                         p.promocaoItemID = pr.ID
	                       and pr.inativo = 0
	                       and PR.DataInicial <= curdate()
	                       and pr.DataFinal >= curdate()
	                       and (select weekday(curdate()) + 1 ) in (pr.Segunda,pr.Terca,pr.Quarta,pr.Quinta,pr.Sexta,pr.Sabado,pr.Domingo)
                         ),0) as PercentualDesconto
                      from                              
                      produto P
                      where p.inativo = 0 ", DiaDaSemana());
        }

        /// <summary>
        /// filtro is appended as raw SQL after " and ". A null or empty filtro returns all active
        /// products, and no match gives an empty list.
        /// </summary>
        public static List<Produto> CarregarListaProdutos(string filtro = "")
        {
            List<Produto> produtos = new List<Produto>();
            using (Conexao cx = Conexao.Inicializar(AppInfo.Local))
            using (MySqlCommand cmd = cx.Connection.CreateCommand())
            {
                cmd.CommandText = SELECT_BASE();

                if (!string.IsNullOrEmpty(filtro))
                {
                    cmd.CommandText += " and " + filtro;
                }

                using (MySqlDataReader reader = cmd.ExecuteReader())
                    while (reader.Read())
                    {
                        produtos.Add(PopularPorReader(reader));
                    }
            }
            return produtos;
        }

        /// <summary>
        /// Returns the first active product whose CodigoBarra equals the parameter value, or null
        /// when none does.
        /// </summary>
        public static Produto LocalizarPorCodigoBarra(string codigoBarra)
        {
            Produto produto = null;
            using (Conexao cx = Conexao.Inicializar(AppInfo.Local))
            using (MySqlCommand cmd = cx.Connection.CreateCommand())
            {
                cmd.CommandText = SELECT_BASE();
                cmd.CommandText += " and p.CodigoBarra = @CodigoBarra";
                cmd.Parameters.AddWithValue("CodigoBarra", codigoBarra);
                using (MySqlDataReader reader = cmd.ExecuteReader())
                    if (reader.Read())
                        produto = PopularPorReader(reader);
            }
            return produto;
        }
        /// <summary>
        /// Matches either CodigoReferencia against the text or ID against its integer value. For
        /// non-numeric text TryParse leaves codigo at 0. Rows come highest ID first and only one is
        /// read, so for "15", a product with ID 40 and reference "15" wins over ID 15.
        /// </summary>
        public static Produto LocalizarPorReferencia(string codigoBarra)
        {
            Produto produto = null;
            using (Conexao cx = Conexao.Inicializar(AppInfo.Local))
            using (MySqlCommand cmd = cx.Connection.CreateCommand())
            {
                int codigo = 0;
                Boolean Sucesso = Int32.TryParse(codigoBarra, out codigo);
                cmd.CommandText = SELECT_BASE();
                cmd.CommandText += " and (p.CodigoReferencia = @codigoBarra";
                cmd.CommandText += " or p.ID = @codigo)";
                cmd.CommandText += @" order by p.ID desc";
                MySqlParameter codigoBarraCod =  cmd.Parameters.AddWithValue("@codigoBarra", codigoBarra);
                MySqlParameter codigoCod = cmd.Parameters.AddWithValue("@codigo", codigo);
                using (MySqlDataReader reader = cmd.ExecuteReader())
                    if (reader.Read())
                    {
                        produto = PopularPorReader(reader);
                    }
            }
            return produto;
        }
        /// <summary>
        /// Returns null when the ID does not exist or the product is inactive.
        /// </summary>
        public static Produto LocalizarPorID(int ProdutoID)
        {
            Produto produto = null;
            using (Conexao cx = Conexao.Inicializar(AppInfo.Local))
            using (MySqlCommand cmd = cx.Connection.CreateCommand())
            {
                cmd.CommandText = SELECT_BASE();
                cmd.CommandText += @" and p.ID = @ProdutoID";
                MySqlParameter codigoCod = cmd.Parameters.AddWithValue("@ProdutoID", ProdutoID);
                using (MySqlDataReader reader = cmd.ExecuteReader())
                    if (reader.Read())
                        produto = PopularPorReader(reader);
            }
            return produto;
        }
    }
}
