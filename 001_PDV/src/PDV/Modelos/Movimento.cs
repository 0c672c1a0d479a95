/*
 * Reads and closes cash-register sessions stored in ecf_movimento in the local database. The
 * loaders fill a Movimento from its row. CarregarTitulos combines the session totals held on the
 * object with the sales payments of each payment type, and FinalizarMovimento uses that list to
 * write the per-type closing rows and the final totals. Every method opens its own Conexao, so the
 * object holds no connection between calls. The object's totals must match the database when
 * CarregarTitulos runs, since the cash line is built from them.
 */
using MySql.Data.MySqlClient;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PDV.Modelos
{
    /// <summary>
    /// A cash-register session of one operator (table ecf_movimento): opened with ValorAbertura,
    /// Status "A" while open and "F" once closed. Suprimentos and sangrias add to TotalSuprimento and
    /// TotalSangria; the payments of the session's sales are totalled per payment type by
    /// CarregarTitulos.
    /// </summary>
    public class Movimento
    {
        /// <summary>
        /// TipoTitulo of the title that carries the drawer's cash: the opening value, suprimentos
        /// and sangrias are booked on it besides its sales (frmFechamentoCaixa takes them off again
        /// to show the sales).
        /// </summary>
        private const string TipoTituloMovimentoPDV = "2. Movimento PDV";

        #region Propriedades

        public int ID { get; set; }
        public int UsuarioID { get; set; }
        public DateTime? DataAbertura { get; set; }
        public string HoraAbertura { get; set; }
        public DateTime? DataFechamento { get; set; }
        /// <summary>
        /// FinalizarMovimento fills this with DateTime.Now.ToShortTimeString(), so its format
        /// follows the machine's culture.
        /// </summary>
        public string HoraFechamento { get; set; }
        public decimal ValorAbertura { get; set; }
        /// <summary>
        /// Running sums of the session's suprimentos and sangrias; CarregarTitulos adds them to the
        /// cash line only.
        /// </summary>
        public decimal TotalSuprimento { get; set; }
        public decimal TotalSangria { get; set; }
        /// <summary>
        /// TotalEntrada, TotalSaida and Saldo stay as loaded until FinalizarMovimento sets them
        /// from the per-type lines.
        /// </summary>
        public decimal TotalEntrada { get; set; }
        public decimal TotalSaida { get; set; }
        public decimal Saldo { get; set; }
        public string Status { get; set; }
        public string CodigoRetaguarda { get; set; }
        public bool SincAbertura { get; set; }
        public bool SincFechamento { get; set; }

        #endregion Propriedades

        #region Construtor

        public Movimento()
        {

        }

        #endregion Construtor

        #region Métodos Estáticos

        /// <summary>
        /// Columns are read by name, so the SELECT in CarregarMovimento must list each one. The
        /// date columns may be NULL and map to null, while the numeric and flag columns are
        /// expected to hold values, since Convert throws on DBNull.
        /// </summary>
        private static Movimento CarregarMovimentoFromReader(MySqlDataReader dr)
        {
            return new Movimento
            {
                ID = Convert.ToInt32(dr["ID"]),
                UsuarioID = Convert.ToInt32(dr["Operador"]),
                DataAbertura = dr["DataAbertura"] is DBNull ? (DateTime?)null : Convert.ToDateTime(dr["DataAbertura"]),
                HoraAbertura = Convert.ToString(dr["HoraAbertura"]),
                DataFechamento = dr["DataFechamento"] is DBNull ? (DateTime?)null : Convert.ToDateTime(dr["DataFechamento"]),
                HoraFechamento = Convert.ToString(dr["HoraFechamento"]),
                ValorAbertura = Convert.ToDecimal(dr["ValorAbertura"]),
                TotalSuprimento = Convert.ToDecimal(dr["TotalSuprimento"]),
                TotalSangria = Convert.ToDecimal(dr["TotalSangria"]),
                TotalEntrada = Convert.ToDecimal(dr["TotalEntrada"]),
                TotalSaida = Convert.ToDecimal(dr["TotalSaida"]),
                Saldo = Convert.ToDecimal(dr["Saldo"]),
                Status = Convert.ToString(dr["Status"]),
                CodigoRetaguarda = Convert.ToString(dr["CodigoRetaguarda"]),
                SincAbertura = Convert.ToBoolean(dr["SincAbertura"]),
                SincFechamento = Convert.ToBoolean(dr["SincFechamento"])
            };
        }

        /// <summary>
        /// Shared query for the loaders: filtro is the WHERE condition, and parametro and valor
        /// give its single parameter. ORDER BY ID DESC LIMIT 1 returns the newest matching row, or
        /// null when none matches.
        /// </summary>
        private static Movimento CarregarMovimento(string filtro, string parametro, int valor)
        {
            Movimento movimento = null;

            using (Conexao cn = Conexao.Inicializar(PDV.AppInfo.Local))
            {
                using (var cmd = cn.Connection.CreateCommand())
                {
                    cmd.CommandText = @"SELECT ID, Operador, DataAbertura, HoraAbertura, DataFechamento, HoraFechamento, ValorAbertura, TotalSuprimento, TotalSangria,
                                               TotalEntrada, TotalSaida, Saldo, Status, CodigoRetaguarda, SincAbertura, SincFechamento
                                        FROM ecf_movimento WHERE " + filtro + " ORDER BY ID DESC LIMIT 1";
                    cmd.Parameters.AddWithValue(parametro, valor);

                    using (var dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                            movimento = CarregarMovimentoFromReader(dr);
                    }
                }
            }

            return movimento;
        }

        /// <summary>
        /// The operator's open session (Status "A"), the latest one if there are several; null when
        /// the operator has none.
        /// </summary>
        public static Movimento CarregarMovimentoAberto(int usuarioID)
        {
            return CarregarMovimento("Operador = @Operador AND Status = 'A'", "@Operador", usuarioID);
        }

        /// <summary>
        /// Returns null when no session has this ID.
        /// </summary>
        public static Movimento CarregarMovimentoPorID(int movimentoID)
        {
            return CarregarMovimento("ID = @ID", "@ID", movimentoID);
        }

        #endregion Métodos Estáticos

        #region Métodos

        /// <summary>
        /// One line per payment type: ValorEntrada is what the session's sales received with it
        /// (vendapag.ValorPago); the cash title (tipo DINHEIRO) also carries the opening value and the
        /// suprimentos as entries and the sangrias as exits. Saldo = ValorEntrada - ValorSaida. The
        /// counted amount and its difference come from the closing, once the session is closed.
        /// </summary>
        public List<MovimentoTitulo> CarregarTitulos()
        {
            var lista = new List<MovimentoTitulo>();

            using (Conexao cn = Conexao.Inicializar(PDV.AppInfo.Local))
            {
                using (var cmd = cn.Connection.CreateCommand())
                {
                    // The LEFT JOIN from pdv_titulos lists every payment type even before a
                    // closing row exists. The correlated subquery sums ValorPago of this session's
                    // sales per type, giving 0 through COALESCE when there are none. Rows come in
                    // title id order.
                    cmd.CommandText = @"SELECT t.id, t.titulo, t.tipo, mt.ID AS MovimentoTituloID, mt.ValorConferencia, mt.ValorDiferenca,
                                               (SELECT COALESCE(SUM(p.ValorPago), 0) FROM vendapag p INNER JOIN venda v ON v.ID = p.VendaID
                                                 WHERE v.MovimentoID = @MovimentoID AND p.TituloID = t.id) AS ValorVendas
                                        FROM pdv_titulos t
                                        LEFT JOIN ecf_movimento_titulo mt ON mt.MovimentoID = @MovimentoID AND mt.IdTitulo = t.id
                                        ORDER BY t.id";
                    cmd.Parameters.AddWithValue("@MovimentoID", ID);

                    using (var dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // Only a title whose tipo is exactly DINHEIRO is treated as the
                            // drawer; any other spelling makes it an ordinary title.
                            bool caixa = Convert.ToString(dr["tipo"]) == "DINHEIRO";
                            // MovimentoTituloID is NULL until the session is closed, which gives
                            // ID 0. For the cash title, TipoTitulo is replaced by the constant,
                            // and the opening value, suprimentos and sangrias come from this
                            // object's properties rather than from the query.
                            var titulo = new MovimentoTitulo
                            {
                                ID = dr["MovimentoTituloID"] is DBNull ? 0 : Convert.ToInt32(dr["MovimentoTituloID"]),
                                TituloID = Convert.ToInt32(dr["id"]),
                                MovimentoID = ID,
                                DescricaoTitulo = Convert.ToString(dr["titulo"]),
                                TipoTitulo = caixa ? TipoTituloMovimentoPDV : Convert.ToString(dr["tipo"]),
                                ValorEntrada = Convert.ToDecimal(dr["ValorVendas"]) + (caixa ? ValorAbertura + TotalSuprimento : 0m),
                                ValorSaida = caixa ? TotalSangria : 0m,
                                ValorConferencia = dr["ValorConferencia"] is DBNull ? 0m : Convert.ToDecimal(dr["ValorConferencia"]),
                                ValorDiferenca = dr["ValorDiferenca"] is DBNull ? 0m : Convert.ToDecimal(dr["ValorDiferenca"])
                            };
                            // Example: opening 100, suprimentos 50, sangrias 30 and cash sales 200
                            // give ValorEntrada 350, ValorSaida 30 and Saldo 320. A card title
                            // with sales of 80 gives 80, 0 and 80.
                            titulo.Saldo = titulo.ValorEntrada - titulo.ValorSaida;
                            lista.Add(titulo);
                        }
                    }
                }
            }

            return lista;
        }

        /// <summary>
        /// Closes the session: stores one ecf_movimento_titulo row per payment type with the amount
        /// counted in listaConferencia (none counted when it is null) and the difference to the
        /// balance, then the closing date, time and totals with Status "F", all in one transaction.
        /// </summary>
        public void FinalizarMovimento(List<MovimentoTitulo> listaConferencia)
        {
            // Lines are rebuilt from the database rather than taken from the caller. Counted
            // values are matched from listaConferencia by TituloID, and the first match wins when
            // a title appears twice.
            var titulos = CarregarTitulos();
            foreach (var titulo in titulos)
            {
                var conferido = listaConferencia?.FirstOrDefault(c => c.TituloID == titulo.TituloID);
                titulo.ValorConferencia = conferido?.ValorConferencia ?? 0m;
                // A title that was not counted gets difference 0 rather than minus its balance. A
                // counted one gets counted minus Saldo: 310 counted against Saldo 320 records -10.
                titulo.ValorDiferenca = conferido == null ? 0m : titulo.ValorConferencia - titulo.Saldo;
            }

            // Date, time and totals are fixed before the transaction, so the database rows and the
            // object receive the same values.
            var dataFechamento = DateTime.Today;
            var horaFechamento = DateTime.Now.ToShortTimeString();
            var totalEntrada = titulos.Sum(t => t.ValorEntrada);
            var totalSaida = titulos.Sum(t => t.ValorSaida);

            using (Conexao cn = Conexao.Inicializar(PDV.AppInfo.Local))
            {
                // The delete, the inserts and the status update share one transaction. On any
                // exception it is rolled back and the exception rethrown, leaving neither partial
                // title rows nor a half-closed session.
                MySqlTransaction transacao = cn.Connection.BeginTransaction();
                try
                {
                    using (var cmd = cn.Connection.CreateCommand())
                    {
                        cmd.Transaction = transacao;
                        // The session's existing title rows are removed first, so closing again
                        // replaces them instead of adding a second set.
                        cmd.CommandText = "DELETE FROM ecf_movimento_titulo WHERE MovimentoID = @MovimentoID";
                        cmd.Parameters.AddWithValue("@MovimentoID", ID);
                        cmd.ExecuteNonQuery();
                    }

                    foreach (var titulo in titulos)
                    {
                        using (var cmd = cn.Connection.CreateCommand())
                        {
                            cmd.Transaction = transacao;
                            cmd.CommandText = @"INSERT INTO ecf_movimento_titulo (MovimentoID, IdTitulo, CodigoRetaguarda, ValorEntrada, ValorSaida, Saldo, ValorConferencia, ValorDiferenca)
                                                VALUES (@MovimentoID, @IdTitulo, @CodigoRetaguarda, @ValorEntrada, @ValorSaida, @Saldo, @ValorConferencia, @ValorDiferenca)";
                            cmd.Parameters.AddWithValue("@MovimentoID", ID);
                            cmd.Parameters.AddWithValue("@IdTitulo", titulo.TituloID);
                            // Each row gets CodigoRetaguarda as the object holds it at this
                            // moment, so the rows carry a code only if GerarCodigoRetaguarda ran
                            // before the closing.
                            cmd.Parameters.AddWithValue("@CodigoRetaguarda", CodigoRetaguarda);
                            cmd.Parameters.AddWithValue("@ValorEntrada", titulo.ValorEntrada);
                            cmd.Parameters.AddWithValue("@ValorSaida", titulo.ValorSaida);
                            cmd.Parameters.AddWithValue("@Saldo", titulo.Saldo);
                            cmd.Parameters.AddWithValue("@ValorConferencia", titulo.ValorConferencia);
                            cmd.Parameters.AddWithValue("@ValorDiferenca", titulo.ValorDiferenca);
                            cmd.ExecuteNonQuery();
                            titulo.ID = (int)cmd.LastInsertedId;
                        }
                    }

                    using (var cmd = cn.Connection.CreateCommand())
                    {
                        cmd.Transaction = transacao;
                        cmd.CommandText = @"UPDATE ecf_movimento SET DataFechamento = @DataFechamento, HoraFechamento = @HoraFechamento, TotalEntrada = @TotalEntrada,
                                                   TotalSaida = @TotalSaida, Saldo = @Saldo, Status = @Status WHERE ID = @ID";
                        cmd.Parameters.AddWithValue("@DataFechamento", dataFechamento);
                        cmd.Parameters.AddWithValue("@HoraFechamento", horaFechamento);
                        cmd.Parameters.AddWithValue("@TotalEntrada", totalEntrada);
                        cmd.Parameters.AddWithValue("@TotalSaida", totalSaida);
                        // The session balance is total entries minus total exits over all lines;
                        // lines of 350/30 and 80/0 give Saldo 400.
                        cmd.Parameters.AddWithValue("@Saldo", totalEntrada - totalSaida);
                        cmd.Parameters.AddWithValue("@Status", "F");
                        cmd.Parameters.AddWithValue("@ID", ID);
                        cmd.ExecuteNonQuery();
                    }

                    transacao.Commit();
                }
                catch
                {
                    transacao.Rollback();
                    throw;
                }
            }

            // The object is updated only after the commit, so after a failure it still shows the
            // session open with its old totals.
            DataFechamento = dataFechamento;
            HoraFechamento = horaFechamento;
            TotalEntrada = totalEntrada;
            TotalSaida = totalSaida;
            Saldo = totalEntrada - totalSaida;
            Status = "F";
        }

        /// <summary>
        /// Gives the session the code that identifies it on the back-office server and saves it
        /// locally, where the synchronization looks the session up by ID and code.
        /// </summary>
        public void GerarCodigoRetaguarda()
        {
            // Format N gives 32 hexadecimal digits without hyphens. Each call replaces the
            // previous code both in the table and on the object.
            var codigo = Guid.NewGuid().ToString("N");

            using (Conexao cn = Conexao.Inicializar(PDV.AppInfo.Local))
            {
                using (var cmd = cn.Connection.CreateCommand())
                {
                    cmd.CommandText = "UPDATE ecf_movimento SET CodigoRetaguarda = @CodigoRetaguarda WHERE ID = @ID";
                    cmd.Parameters.AddWithValue("@CodigoRetaguarda", codigo);
                    cmd.Parameters.AddWithValue("@ID", ID);
                    cmd.ExecuteNonQuery();
                }
            }

            CodigoRetaguarda = codigo;
        }

        #endregion Métodos
    }
}
