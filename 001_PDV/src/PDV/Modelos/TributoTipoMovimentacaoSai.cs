/*
 * Maps one row of the TributoTipoMovimentacaoSai table, holding CST codes, rates, base reduction,
 * CFOP and document model, and loads it from the local MySQL database. BuscarPorTributoTipoMovId
 * opens a connection through Conexao with AppInfo.Local and runs a parameterized query filtered by
 * id, UF and Status = 1. It passes the first row to CarregarEntidade, which converts each column
 * by property name, and returns null when nothing matches.
 */
using MySql.Data.MySqlClient;
using System;
using System.Data.Common;
using System.Windows.Forms;

namespace PDV.Modelos
{
    public class TributoTipoMovimentacaoSai
    {
        #region Propriedades

        public virtual int TributoTipoMovId { get; set; }
        public virtual string UF { get; set; }
        public virtual string CST_ICMS { get; set; }
        public virtual string CST_PIS { get; set; }
        public virtual string CST_COFINS { get; set; }
        public virtual string CST_IPI { get; set; }
        public virtual decimal AliquotaEstadual { get; set; }
        public virtual decimal AliquotaInterestadual { get; set; }
        public virtual decimal ReducaoBC { get; set; }
        public virtual string CFOP { get; set; }
        public virtual string ModeloDocumento { get; set; }
        /// <summary>
        /// Each new instance gets a fresh GUID string; CarregarEntidade overwrites it with the
        /// stored value when loading.
        /// </summary>
        public virtual string Uuid { get; set; } = Guid.NewGuid().ToString();

        #endregion Propriedades

        #region Construtores

        public TributoTipoMovimentacaoSai()
        {
            // CST_ICMS starts empty rather than null, while the other strings stay null until they
            // are set.
            this.CST_ICMS = String.Empty;
        }

        #endregion Construtores

        #region Métodos Privados Estáticos

        /// <summary>
        /// Columns are read by the property names from nameof, so they must match the SELECT
        /// columns. Convert.ToString turns a DBNull into an empty string, but Convert.ToInt32 and
        /// Convert.ToDecimal throw on DBNull.
        /// </summary>
        private static TributoTipoMovimentacaoSai CarregarEntidade(MySqlDataReader dr)
        {
            return new TributoTipoMovimentacaoSai
            {
                TributoTipoMovId = Convert.ToInt32(dr[nameof(TributoTipoMovimentacaoSai.TributoTipoMovId)]),
                UF = Convert.ToString(dr[nameof(TributoTipoMovimentacaoSai.UF)]),
                CST_ICMS = Convert.ToString(dr[nameof(TributoTipoMovimentacaoSai.CST_ICMS)]),
                CST_PIS = Convert.ToString(dr[nameof(TributoTipoMovimentacaoSai.CST_PIS)]),
                CST_COFINS = Convert.ToString(dr[nameof(TributoTipoMovimentacaoSai.CST_COFINS)]),
                CST_IPI = Convert.ToString(dr[nameof(TributoTipoMovimentacaoSai.CST_IPI)]),
                AliquotaEstadual = Convert.ToDecimal(dr[nameof(TributoTipoMovimentacaoSai.AliquotaEstadual)]),
                AliquotaInterestadual = Convert.ToDecimal(dr[nameof(TributoTipoMovimentacaoSai.AliquotaInterestadual)]),
                ReducaoBC = Convert.ToDecimal(dr[nameof(TributoTipoMovimentacaoSai.ReducaoBC)]),
                CFOP = Convert.ToString(dr[nameof(TributoTipoMovimentacaoSai.CFOP)]),
                ModeloDocumento = Convert.ToString(dr[nameof(TributoTipoMovimentacaoSai.ModeloDocumento)]),
                Uuid = Convert.ToString(dr[nameof(TributoTipoMovimentacaoSai.Uuid)])
            };
        }

        #endregion Métodos Privados Estáticos

        #region Métodos Públicos Estáticos

        /// <summary>
        /// Rows whose Status is not 1 are never returned, even when both id and uf match.
        /// </summary>
        public static TributoTipoMovimentacaoSai BuscarPorTributoTipoMovId(int tributoTipoMovId, string uf)
        {
            string sql = @" SELECT " +
                         "     TributoTipoMovId, UF, CST_ICMS, CST_PIS, CST_COFINS, " +
                         "     CST_IPI, AliquotaEstadual, AliquotaInterestadual, ReducaoBC, CFOP, " +
                         "     ModeloDocumento, UUID FROM TributoTipoMovimentacaoSai" +
                         " WHERE TributoTipoMovId = @TributoTipoMovId" +
                         "   AND UF = @UF" +
                         "   AND Status = 1 ";

            // Stays null when the reader has no row, and that null is what callers receive.
            TributoTipoMovimentacaoSai tributoTipoMovimentacaoSai = null;

            // The reader is closed first, then the command and the connection wrapper are disposed
            // when the block exits.
            using (Conexao conexao = Conexao.Inicializar(AppInfo.Local))
            using (MySqlCommand cmd = conexao.Connection.CreateCommand())
            {
                cmd.CommandText = sql;
                MySqlParameter pTributoTipoMovId = cmd.Parameters.AddWithValue("@TributoTipoMovId", tributoTipoMovId);
                MySqlParameter pUF = cmd.Parameters.AddWithValue("@UF", uf);

                using (var dr = cmd.ExecuteReader())
                {
                    // Only the first row is read, so if several rows match, the rest are ignored.
                    if (dr.Read())
                    {
                        tributoTipoMovimentacaoSai = CarregarEntidade(dr);
                    }
                }
            }
            return tributoTipoMovimentacaoSai;
        }

        #endregion Métodos Públicos Estáticos
    }
}
