/*
 * Loads rows of pdv_titulos into Titulo objects, either by id, all at once, or only those whose
 * processador_tef is not empty. Each of the three public loaders opens and disposes its own
 * connection through Conexao.Inicializar(PDV.AppInfo.Local) and selects the same five columns.
 * Each one then passes every row read to CarregarTituloFromReader, which holds the single mapping
 * from columns to properties. No state is kept between calls.
 */
using MySql.Data.MySqlClient;
using System;
using System.Collections.Generic;

namespace PDV.Modelos
{
    public class Titulo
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

        public string TipoTitulo
        {
            get;
            set;
        }
        /// <summary>
        /// Holds -1 when codigo_pdv is NULL, so an unset code can be told apart from a stored 0.
        /// </summary>
        public int CodigoPDV
        {
            get;
            set;
        }

        public string GerenciadorTEF {
            get;
            set;
        }

        #endregion Propriedades

        #region Construtor

        public Titulo()
        {

        }

        #endregion Construtor

        #region Métodos Estáticos

        #region CarregarTituloPorCodigo

        /// <summary>
        /// Maps column titulo to Descricao, tipo to TipoTitulo and processador_tef to
        /// GerenciadorTEF. Convert.ToString turns a NULL in those text columns into an empty
        /// string, and a NULL codigo_pdv becomes -1.
        /// </summary>
        private static Titulo CarregarTituloFromReader(MySqlDataReader dr)
        {
            return new Titulo
            {
                ID = Convert.ToInt32(dr["id"]),
                Descricao = Convert.ToString(dr["titulo"]),
                TipoTitulo = Convert.ToString(dr["tipo"]),
                CodigoPDV = (dr["codigo_pdv"] is DBNull) ? -1 : Convert.ToInt32(dr["codigo_pdv"]),
                GerenciadorTEF = Convert.ToString(dr["processador_tef"])
            };
        }

        public static Titulo CarregarTituloPorCodigo(int codigo)
        {
            Titulo c = null;

            using (Conexao cn = Conexao.Inicializar(PDV.AppInfo.Local))
            {
                using (var cmd = cn.Connection.CreateCommand())
                {
                    cmd.CommandText = @"SELECT id, titulo, tipo, codigo_pdv, processador_tef FROM pdv_titulos WHERE id = @id";

                    var codigoParameter = cmd.Parameters.AddWithValue("@id", codigo);

                    using (var dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                            c = CarregarTituloFromReader(dr);
                    }
                }
            }

            return c;
        }


        #endregion CarregarTituloPorCodigo

        #region CarregarTodosTitulos

        /// <summary>
        /// There is no ORDER BY, so rows come back in whatever order the database returns them. The
        /// result is an empty list when the table has no rows.
        /// </summary>
        public static List<Titulo> CarregarTodosTitulos()
        {
            var lst = new List<Titulo>();

            using (Conexao cn = Conexao.Inicializar(PDV.AppInfo.Local))
            {
                using (var cmd = cn.Connection.CreateCommand())
                {
                    cmd.CommandText = @"SELECT id, titulo, tipo, codigo_pdv, processador_tef  FROM pdv_titulos";

                    using (var dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            lst.Add(CarregarTituloFromReader(dr));
                        }
                    }
                }
            }

            return lst;
        }


        #endregion CarregarTodosTitulos

        #region CarregarTitulosTEF

        /// <summary>
        /// Returns only the titles that name a processador_tef, as Titulo objects built the same
        /// way as in the other loaders.
        /// </summary>
        public static List<Titulo> CarregarTitulosTEF()
        {
            var lst = new List<Titulo>();

            using (Conexao cn = Conexao.Inicializar(PDV.AppInfo.Local))
            {
                using (var cmd = cn.Connection.CreateCommand())
                {
                    // In SQL, NULL != '' is not true, so rows with a NULL processador_tef are left
                    // out along with those holding an empty string.
                    cmd.CommandText = @"SELECT id, titulo, tipo, codigo_pdv, processador_tef  FROM pdv_titulos where processador_tef != ''";

                    using (var dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            lst.Add(CarregarTituloFromReader(dr));
                        }
                    }
                }
            }

            return lst;
        }


        #endregion CarregarTitulosTEF
        #endregion Métodos Estáticos
    }
}
