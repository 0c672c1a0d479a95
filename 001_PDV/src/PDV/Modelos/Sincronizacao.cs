/*
 * Copies data between a server database and a local one and records per-table progress in a
 * sincronizacao table. Reference tables flow from server to local: SincronizarTabela reads server
 * rows whose ID is above the stored Sequencia, writes them locally inside a local transaction,
 * then raises Sequencia to the highest ID read, so each call only picks up newer rows.
 * Configuration rows follow the same Sequencia idea along a separate path, one row per call. Cash
 * movements and sales flow the other way, local to server, optionally inside a server transaction,
 * and rely on the flags SincAbertura, SincFechamento and VendaSincronizada to skip work already
 * sent. Column lists are read from information_schema, so most SQL is built from each table's
 * current columns.
 */
using System;
using MySql.Data.MySqlClient;
using System.Linq;
using Dapper;
using System.Windows.Forms;

namespace PDV.Modelos
{
    /// <summary>
    /// An instance mirrors one row of the sincronizacao table (table name plus progress). The
    /// static members do the copying and build instances only to read or store that row's
    /// Sequencia.
    /// </summary>
    public class Sincronizacao
    {
        /// <summary>
        /// CarregarSincronizacao sets this to 0 when the table has no progress row, and
        /// SincronizarConfiguracao passes the value it looked up itself. Both routes feed Salvar's
        /// choice between insert and update.
        /// </summary>
        private int _ID;
        private string _Tabela;
        /// <summary>
        /// Highest server ID already copied for Tabela. SincronizarTabela and
        /// SincronizarConfiguracao ask the server only for IDs above it, so lowering it makes the
        /// next run copy rows again.
        /// </summary>
        private long _Sequencia;

        public Sincronizacao()
        {
        }

        public int ID
        {
            get { return _ID; }
            set { _ID = value; }
        }

        public string Tabela
        {
            get { return _Tabela; }
            set { _Tabela = value; }
        }

        public long Sequencia
        {
            get { return _Sequencia; }
            set { _Sequencia = value; }
        }

        /// <summary>
        /// Inserts when ID is 0, meaning the row has no record in sincronizacao yet. When ID is
        /// set, the stored Sequencia is updated. On insert, ID is taken from LAST_INSERT_ID so a later call on
        /// the same object does not insert a second row.
        /// </summary>
        public void Salvar(string caminhoDB)
        {
            if (ID == 0)
            {
                // Both branches open their own connection from caminhoDB and dispose it when the
                // statement finishes.
                using (var ConexaoBD = Conexao.Inicializar(caminhoDB))
                {
                    using (var Comando = ConexaoBD.Connection.CreateCommand())
                    {
                        Comando.CommandText = @"
                        INSERT INTO sincronizacao
                        (
                            Tabela,
                            Sequencia
                        )
                        VALUES
                        (
                            @Tabela,
                            @Sequencia
                        );

                        select LAST_INSERT_ID() as ID
                    ";

                        Comando.Parameters.AddWithValue("@Tabela", Tabela);
                        Comando.Parameters.AddWithValue("@Sequencia", Sequencia);
                        // The INSERT returns no result set, so the reader's first result is the
                        // SELECT. Because it runs in the same batch on the same connection,
                        // LAST_INSERT_ID gives the key just generated.
                        var Atualizar = Comando.ExecuteReader();
                        // If no row comes back, ID stays 0 and a later Salvar on this object would
                        // insert again.
                        if (Atualizar.Read())
                        {
                            ID = Convert.ToInt32(Atualizar["ID"]);
                        }
                    }
                }
            }
            else
            {
                using (var ConexaoBD = Conexao.Inicializar(caminhoDB))
                {
                    using (var Comando = ConexaoBD.Connection.CreateCommand())
                    {
                        // Only Sequencia is written. Tabela is fixed once the row exists, so
                        // changing Tabela on a loaded object has no effect here.
                        Comando.CommandText = "UPDATE sincronizacao SET Sequencia = @Sequencia WHERE ID = @ID";
                        Comando.Parameters.AddWithValue("@Sequencia", Sequencia);
                        Comando.Parameters.AddWithValue("@ID", ID);
                        Comando.ExecuteNonQuery();
                    }
                }
            }
        }

        /// <summary>
        /// Never returns null. When a row matches nomeTabela, its ID, Tabela and Sequencia are read
        /// from the first row only. Otherwise it returns an unsaved object with ID 0 and Sequencia
        /// 0, so a first sync reads every server row with ID above 0 and the following Salvar
        /// inserts the progress row.
        /// </summary>
        public static Sincronizacao CarregarSincronizacao(string nomeTabela)
        {
            Sincronizacao Retorno = null;
            using (var ConexaoBD = Conexao.Inicializar(""))
            {
                using (var Comando = ConexaoBD.Connection.CreateCommand())
                {
                    // The table name is bound as a parameter, so any string is compared as a value
                    // against the Tabela column.
                    Comando.CommandText = "select * from sincronizacao where Tabela = @Tabela";
                    Comando.Parameters.AddWithValue("@Tabela", nomeTabela);
                    var Atualizar = Comando.ExecuteReader();
                    if (Atualizar.Read())
                    {
                        Retorno = new Sincronizacao();
                        Retorno.ID = Convert.ToInt32(Atualizar["ID"]);
                        Retorno.Tabela = Convert.ToString(Atualizar["Tabela"]);
                        Retorno.Sequencia = Convert.ToInt64(Atualizar["Sequencia"]);
                    }
                    else
                    {
                        // Tabela is set to the requested name so that a later Salvar on this
                        // object stores the row under that name.
                        Retorno = new Sincronizacao
                        {
                            ID = 0,
                            Tabela = nomeTabela,
                            Sequencia = 0
                        };
                    }
                }
            }
            return Retorno;
        }

        /// <summary>
        /// Counts rows of nomeTabela whose CodigoRetaguarda equals the given code and reports
        /// whether any exist. The table name goes into the SQL text, because a parameter can only
        /// carry values and not identifiers; the code is bound as a parameter. SincronizarTabela
        /// passes a server row's ID here, so local CodigoRetaguarda values are compared against
        /// server IDs.
        /// </summary>
        public static bool ExisteRegistro(string nomeTabela, string codigoRetaguarda)
        {
            using (var ConexaoBD = Conexao.Inicializar(""))
            {
                using (var Comando = ConexaoBD.Connection.CreateCommand())
                {
                    Comando.CommandText = String.Format("Select count(*) from {0} " +
                                                        "where CodigoRetaguarda = @CodigoRetaguarda", nomeTabela);
                    Comando.Parameters.AddWithValue("@CodigoRetaguarda", codigoRetaguarda);
                    // ExecuteScalar returns the single count. Any count above 0 gives true, e.g. 2
                    // matching rows give true and 0 gives false.
                    return Convert.ToInt32(Comando.ExecuteScalar()) > 0;
                }
            }
        }

        /// <summary>
        /// Splits on commas with no trimming. An empty list gives a one-element array holding an
        /// empty string, so loops over the result still run once.
        /// </summary>
        static string[] dividirColunas(string sColunas)
        {
            return sColunas.Split(',');
        }

        /// <summary>
        /// Builds the column list from information_schema for the current database. MySQL's
        /// group_concat gives one comma-separated string, and grouping by TABLE_NAME gives at most
        /// one row. The third argument picks whether each name is prefixed with the table name. An unknown table returns "", so
        /// callers then work with an empty list.
        /// </summary>
        static string buscarListaColunasTabela(string nomeTabela, string caminhoDB, bool comPrefixoNomeTabela = true)
        {
            using (var ConexaoBD = Conexao.Inicializar(caminhoDB))
            {
                using (var Comando = ConexaoBD.Connection.CreateCommand())
                {
                    // Example for table t with columns ID and X: with the prefix the group_concat
                    // yields a string such as "t.ID,t.X", without it "ID,X". nomeTabela is placed
                    // into the SQL as a quoted literal, not bound as a parameter.
                    Comando.CommandText = String.Format("Select group_concat({1}COLUMN_NAME) " +
                                                        "AS listaColunas from " +
                                                        "information_schema.columns " +
                                                        "where TABLE_SCHEMA = Database() " +
                                                        "AND TABLE_NAME = '{0}' " +
                                                        "GROUP BY TABLE_NAME", nomeTabela, comPrefixoNomeTabela ? "TABLE_NAME, '.', " : "");
                    var Atualizar = Comando.ExecuteReader();
                    if (Atualizar.Read())
                    {
                        return Convert.ToString(Atualizar["listaColunas"]);
                    }
                }
            }
            return "";
        }

        /// <summary>
        /// Pulls new rows of one table from the server into the local copy. When listaColunas is
        /// empty, it is filled from the schema with table prefixes, and that one list drives both
        /// the server SELECT and the local write. With dispararException false, any failure from
        /// the column lookup to the commit is hidden from the caller.
        /// </summary>
        public static void SincronizarTabela(string nomeTabela, string listaColunas = "", bool dispararException = true)
        {
            try
            {
                // Passing a non-empty list skips this lookup and limits both the SELECT and the
                // local write to the listed columns, which must then carry the "table." prefix
                // form that the loops below strip.
                if (String.IsNullOrEmpty(listaColunas))
                {
                    listaColunas = buscarListaColunasTabela(nomeTabela, "");
                }

                // Both connections stay open together. The server reader is consumed row by row
                // while local writes and ExisteRegistro lookups run on other connections.
                using (var ConexaoRetaguarda = Conexao.Inicializar(AppInfo.Servidor))
                {
                    using (var ConexaoLocal = Conexao.Inicializar(""))
                    {
                        // Covers the writes made through ConexaoLocal. Any error in the block
                        // below rolls it back and passes the exception to the outer catch.
                        MySqlTransaction Transacao = ConexaoLocal.Connection.BeginTransaction();
                        try
                        {
                            // Loaded inside the try, so a failed lookup also rolls back. Its
                            // Sequencia is the lower bound for the server query.
                            var pSincronizacao = CarregarSincronizacao(nomeTabela);
                            using (var Comando = ConexaoRetaguarda.Connection.CreateCommand())
                            {
                                // Example: Sequencia 10 and list "t.ID,t.X" give "Select t.ID,t.X
                                // from t Where ID > @pSequencia Order by ID". Only server rows
                                // with ID 11 and above come back, in ID order.
                                Comando.CommandText = String.Format(@"Select {1} from {0} Where ID > @pSequencia Order by ID", nomeTabela, listaColunas);
                                var pSequencia = Comando.Parameters.AddWithValue("@pSequencia", pSincronizacao.Sequencia);
                                var Atualizar = Comando.ExecuteReader();
                                // Largest server ID read in this run; stays 0 when the server
                                // returns no rows.
                                int nID = 0;
                                while (Atualizar.Read())
                                {
                                    using (var InsertUpdate = ConexaoLocal.Connection.CreateCommand())
                                    {
                                        // The server row's ID is used as the CodigoRetaguarda to
                                        // look for, so the branch depends on whether a local row
                                        // already carries that server ID.
                                        if (ExisteRegistro(nomeTabela, Convert.ToString(Atualizar["ID"])))
                                        {
                                            var strComando = "INSERT INTO " + nomeTabela + " SET ";
                                            foreach (var Coluna in dividirColunas(listaColunas))
                                            {
                                                var strNome = Coluna.Replace(nomeTabela + ".", "");
                                                strComando += String.Format("{0} = '{1}',", Coluna, Atualizar[strNome]);
                                            }
                                        }
                                        else
                                        {
                                            // Builds REPLACE with one parameter per column, bound
                                            // by position from the reader. Example: list
                                            // "t.ID,t.X" gives "REPLACE INTO t (t.ID,t.X)
                                            // Values(@ID,@X);" with ID taken from Atualizar[0] and
                                            // X from Atualizar[1]. Position works because the
                                            // reader's columns come from the same list in the same
                                            // order. REPLACE overwrites any local row that has the
                                            // same primary or unique key.
                                            InsertUpdate.CommandText = String.Format("REPLACE INTO {0} ({1}) Values(", nomeTabela, listaColunas);
                                            var colunas = dividirColunas(listaColunas);
                                            for (var x = 0; x <= colunas.Length - 1; x++)
                                            {
                                                // The "table." prefix is removed so each parameter
                                                // is named after the bare column.
                                                var strNome = colunas[x].Replace(nomeTabela + ".", "");
                                                InsertUpdate.CommandText += "@" + strNome;
                                                var pParametro = InsertUpdate.Parameters.AddWithValue(strNome, Atualizar[x]);
                                                // A comma follows every placeholder but the last,
                                                // e.g. three columns give @A,@B,@C.
                                                if (x < colunas.Length - 1)
                                                {
                                                    InsertUpdate.CommandText += ",";
                                                }
                                            }
                                            InsertUpdate.CommandText += ");";
                                            int nInsertUpdate = InsertUpdate.ExecuteNonQuery();
                                        }
                                        // Runs for every row read, whichever branch was taken, so
                                        // the progress mark can move past every returned row.
                                        int nIDRegistro = Convert.ToInt32(Atualizar["ID"]);
                                        if (nIDRegistro > nID)
                                        {
                                            nID = nIDRegistro;
                                        }
                                    }
                                }
                                // Example: Sequencia 10 with server rows 11, 12 and 15 becomes 15.
                                // With no rows, nID is 0 and Math.Max keeps 10.
                                pSincronizacao.Sequencia = Math.Max(pSincronizacao.Sequencia, nID);
                                // Inserts the progress row on a table's first sync (ID 0) and
                                // updates it on later runs.
                                pSincronizacao.Salvar("");
                                // Reached only after every row and the progress mark were written.
                                Transacao.Commit();
                            }
                        }
                        catch (Exception ex)
                        {
                            // Undoes the local writes, then hands the error to the outer catch.
                            Transacao.Rollback();
                            throw ex;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // With dispararException false the error is swallowed, and the caller cannot tell
                // whether any rows were copied.
                if (dispararException)
                {
                    throw ex;
                }
            }
        }

        /// <summary>
        /// These wrappers pass an empty list, so each call reads the table's columns from the
        /// schema, with prefixes, before copying.
        /// </summary>
        public static void SincronizarUsuarios(bool dispararException = true)
        {
            SincronizarTabela("usuario", "", dispararException);
        }

        /// <summary>
        /// Same path as SincronizarUsuarios; only the table name differs.
        /// </summary>
        public static void SincronizarProdutos(bool dispararException = true)
        {
            SincronizarTabela("produtos", "", dispararException);
        }

        public static void SincronizarTitulos(bool dispararException = true)
        {
            SincronizarTabela("titulo", "", dispararException);
        }

        public static void SincronizarPlanosPag(bool dispararException = true)
        {
            SincronizarTabela("plano_pagamento", "", dispararException);
        }

        public static void SincronizarClientes(bool dispararException = true)
        {
            SincronizarTabela("cliente", "", dispararException);
        }

        /// <summary>
        /// Same path as the other wrappers, for the cidade table.
        /// </summary>
        public static void SincronizarCidades(bool dispararException = true)
        {
            SincronizarTabela("cidade", "", dispararException);
        }

        /// <summary>
        /// Copies a single conf_ecf row from the server, the first one with ID above the stored
        /// sequence. This runs on its own, not through SincronizarTabela, and with no transaction.
        /// The local sincronizacao row for 'conf_ecf' then takes that row's ID, so the next call
        /// asks for a later one.
        /// </summary>
        public static void SincronizarConfiguracao(bool dispararException = true)
        {
            try
            {
                using (var ConexaoLocal = Conexao.Inicializar(AppInfo.Local))
                {
                    using (var ConexaoRetaguarda = Conexao.Inicializar(AppInfo.Servidor))
                    {
                        // Both stay 0 when no local progress row exists for conf_ecf. That choice
                        // leads to the INSERT branch below and a first Salvar that inserts the
                        // progress row.
                        int nSequencia = 0;
                        int nID = 0;
                        using (var LocalSinc = ConexaoLocal.Connection.CreateCommand())
                        {
                            // Reads the progress row directly by a fixed table name instead of
                            // through CarregarSincronizacao.
                            LocalSinc.CommandText = "select * from sincronizacao where Tabela = 'conf_ecf'";
                            using (var Atualizar = LocalSinc.ExecuteReader())
                            {
                                if (Atualizar.Read())
                                {
                                    nID = Convert.ToInt32(Atualizar["ID"]);
                                    nSequencia = Convert.ToInt32(Atualizar["Sequencia"]);
                                }
                            }
                        }
                        using (var ConfRetaguarda = ConexaoRetaguarda.Connection.CreateCommand())
                        {
                            // Limit 1 means one call copies at most one configuration row. The ID
                            // bound to @pSequencia is compared as an int.
                            ConfRetaguarda.CommandText = "Select * from conf_ecf where ID > @pSequencia Limit 1";
                            ConfRetaguarda.Parameters.AddWithValue("@pSequencia", nSequencia);
                            using (var Atualizar = ConfRetaguarda.ExecuteReader())
                            {
                                if (Atualizar.Read())
                                {
                                    using (var LocalConf = ConexaoLocal.Connection.CreateCommand())
                                    {
                                        // nID is the progress row's key, not a conf_ecf key: 0
                                        // picks INSERT and any other value picks REPLACE.
                                        if (nID == 0)
                                        {
                                            LocalConf.CommandText = @"INSERT INTO conf_ecf SET 
                                                        EnderecoCompleto           = @EnderecoCompleto         ,
                                                        Bairro                     = @Bairro                   ,
                                                        CartaoCNPJ                 = @CartaoCNPJ               ,
                                                        CartaoCPF                  = @CartaoCPF                ,
                                                        CartaoChequePre            = @CartaoChequePre          ,
                                                        CartaoConvenio             = @CartaoConvenio           ,
                                                        CartaoFidelidade           = @CartaoFidelidade         ,
                                                        CartaoValePresente         = @CartaoValePresente       ,
                                                        CartaoValeDesconto         = @CartaoValeDesconto       ,
                                                        CartaoOutros               = @CartaoOutros             ,
                                                        CartaoPedidos              = @CartaoPedidos            ,
                                                        CartaoVale                 = @CartaoVale               ,
                                                        CartaoDebitos              = @CartaoDebitos            ,
                                                        Sincronizado               = @Sincronizado             ,
                                                        SiglaUF                    = @SiglaUF                  ,
                                                        CimestreMaisRecente        = @CimestreMaisRecente      ,
                                                        NovaTributacao             = @NovaTributacao           ,
                                                        Limite_Influencia_Desconto = @Limite_Influencia_Desconto,
                                                        AcreDescEmRealPercen       = @AcreDescEmRealPercen        ";
                                        }
                                        else
                                        {
                                            // Same column list and parameters as the INSERT
                                            // branch; only the verb differs.
                                            LocalConf.CommandText = @"REPLACE INTO conf_ecf SET
                                                        EnderecoCompleto           = @EnderecoCompleto         ,
                                                        Bairro                     = @Bairro                   ,
                                                        CartaoCNPJ                 = @CartaoCNPJ               ,
                                                        CartaoCPF                  = @CartaoCPF                ,
                                                        CartaoChequePre            = @CartaoChequePre          ,
                                                        CartaoConvenio             = @CartaoConvenio           ,
                                                        CartaoFidelidade           = @CartaoFidelidade         ,
                                                        CartaoValePresente         = @CartaoValePresente       ,
                                                        CartaoValeDesconto         = @CartaoValeDesconto       ,
                                                        CartaoOutros               = @CartaoOutros             ,
                                                        CartaoPedidos              = @CartaoPedidos            ,
                                                        CartaoVale                 = @CartaoVale               ,
                                                        CartaoDebitos              = @CartaoDebitos            ,
                                                        Sincronizado               = @Sincronizado             ,
                                                        SiglaUF                    = @SiglaUF                  ,
                                                        CimestreMaisRecente        = @CimestreMaisRecente      ,
                                                        NovaTributacao             = @NovaTributacao           ,
                                                        Limite_Influencia_Desconto = @Limite_Influencia_Desconto,
                                                        AcreDescEmRealPercen       = @AcreDescEmRealPercen        ";
                                        }
                                        // Each value is read from the server row by column name.
                                        // If the server table lacks a listed column, the reader
                                        // throws, and with dispararException false the catch below
                                        // hides it.
                                        LocalConf.Parameters.AddWithValue("@EnderecoCompleto", Atualizar["EnderecoCompleto"]);
                                        LocalConf.Parameters.AddWithValue("@Bairro", Atualizar["Bairro"]); 
                                        LocalConf.Parameters.AddWithValue("@CartaoCNPJ", Atualizar["CartaoCNPJ"]); 
                                        LocalConf.Parameters.AddWithValue("@CartaoCPF", Atualizar["CartaoCPF"]); 
                                        LocalConf.Parameters.AddWithValue("@CartaoChequePre", Atualizar["CartaoChequePre"]); 
                                        LocalConf.Parameters.AddWithValue("@CartaoConvenio", Atualizar["CartaoConvenio"]); 
                                        LocalConf.Parameters.AddWithValue("@CartaoFidelidade", Atualizar["CartaoFidelidade"]); 
                                        LocalConf.Parameters.AddWithValue("@CartaoValePresente", Atualizar["CartaoValePresente"]); 
                                        LocalConf.Parameters.AddWithValue("@CartaoValeDesconto", Atualizar["CartaoValeDesconto"]); 
                                        LocalConf.Parameters.AddWithValue("@CartaoOutros", Atualizar["CartaoOutros"]); 
                                        LocalConf.Parameters.AddWithValue("@CartaoPedidos", Atualizar["CartaoPedidos"]); 
                                        LocalConf.Parameters.AddWithValue("@CartaoVale", Atualizar["CartaoVale"]); 
                                        LocalConf.Parameters.AddWithValue("@CartaoDebitos", Atualizar["CartaoDebitos"]); 
                                        LocalConf.Parameters.AddWithValue("@Sincronizado", Atualizar["Sincronizado"]); 
                                        LocalConf.Parameters.AddWithValue("@SiglaUF", Atualizar["SiglaUF"]); 
                                        LocalConf.Parameters.AddWithValue("@CimestreMaisRecente", Atualizar["CimestreMaisRecente"]); 
                                        LocalConf.Parameters.AddWithValue("@NovaTributacao", Atualizar["NovaTributacao"]); 
                                        LocalConf.Parameters.AddWithValue("@Limite_Influencia_Desconto", Atualizar["Limite_Influencia_Desconto"]); 
                                        LocalConf.Parameters.AddWithValue("@AcreDescEmRealPercen", Atualizar["AcreDescEmRealPercen"]); 
                                        var nConfEcf = LocalConf.ExecuteNonQuery();
                                        // Passing nID makes Salvar update the existing progress
                                        // row, or insert one when nID is 0. Sequencia becomes this
                                        // server row's ID, e.g. row 4 read after sequence 0 stores
                                        // 4, so the next call asks for IDs above 4.
                                        new Sincronizacao { ID = nID, Tabela = "conf_ecf", Sequencia = Convert.ToInt64(Atualizar["ID"]) }.Salvar(AppInfo.Local);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // As in SincronizarTabela, dispararException false hides every failure of this
                // method.
                if (dispararException)
                {
                    throw ex;
                }
            }
        }

        /// <summary>
        /// conf_terminal goes through the generic column-driven copy, unlike conf_ecf, which has a
        /// fixed column list above.
        /// </summary>
        public static void SincronizarTerminais(bool dispararException = true)
        {
            SincronizarTabela("conf_terminal", "", dispararException);
        }

        /// <summary>
        /// Pushes one cash movement to the server in up to two stages, opening then closing. Each
        /// stage is guarded by a flag on movimento so a stage already sent is not repeated, and
        /// afterwards both flags are written to the local ecf_movimento row. It returns at once in
        /// TelaDoCaixa mode. With abrirTransacao false no server transaction is begun, so the
        /// commit and rollback steps are skipped.
        /// </summary>
        public static void SincronizarMovimento(Movimento movimento, bool abrirTransacao = true)
        {
            if (AppInfo.ModoTrabalho == AppInfo.ModosTrabalho.TelaDoCaixa)
                return;

            using (var ConexaoLocal = Conexao.Inicializar(AppInfo.Local))
            {
                using (var ConexaoRetaguarda = Conexao.Inicializar(AppInfo.Servidor))
                {
                    MySqlTransaction Transacao = null;
                    if (abrirTransacao)
                    {
                        Transacao = ConexaoRetaguarda.Connection.BeginTransaction();
                    }
                    try
                    {

                        // Opening stage; runs only while SincAbertura is false.
                        if (!movimento.SincAbertura)
                        {
                            // A code is needed before the insert, because the closing update and
                            // the local flag update both find the row by CodigoRetaguarda.
                            if (String.IsNullOrEmpty(movimento.CodigoRetaguarda))
                            {
                                movimento.GerarCodigoRetaguarda();
                            }
                            using (var AberturaRetaguarda = ConexaoRetaguarda.Connection.CreateCommand())
                            {
                                // Null when abrirTransacao is false.
                                AberturaRetaguarda.Transaction = Transacao;
                                AberturaRetaguarda.CommandText = @"
                                INSERT INTO ecf_movimento 
                                (
                                    Operador,
                                    DataAbertura,
                                    HoraAbertura,
                                    Status,
                                    CodigoRetaguarda
                                ) 
                                VALUES
                                (
                                    @Operador,
                                    @DataAbertura,
                                    @HoraAbertura,
                                    @Status,
                                    @CodigoRetaguarda
                                );";

                                AberturaRetaguarda.Parameters.AddWithValue("@Operador", movimento.UsuarioID);
                                var pDataAbertura = AberturaRetaguarda.Parameters.AddWithValue("@DataAbertura", movimento.DataAbertura);
                                var pHoraAbertura = AberturaRetaguarda.Parameters.AddWithValue("@HoraAbertura", movimento.HoraAbertura);
                                // The server row is always created with Status "A";
                                // movimento.Status reaches the server only through the closing
                                // update below.
                                var pStatus = AberturaRetaguarda.Parameters.AddWithValue("@Status", "A");
                                var pCodigoRetaguarda = AberturaRetaguarda.Parameters.AddWithValue("@CodigoRetaguarda", movimento.CodigoRetaguarda);

                                int nAberturaRetaguarda = AberturaRetaguarda.ExecuteNonQuery();
                                // Set in memory right after the insert so the check below can run
                                // in the same call. For example, a movement opened and closed
                                // before its first sync is inserted and then updated in one call.
                                movimento.SincAbertura = true;
                            }
                        }
                        if (movimento.SincAbertura)
                        {
                            // Closing stage needs Status "F" and SincFechamento false, so a
                            // movement in any other status only has its opening sent.
                            if ((movimento.Status == "F") && !movimento.SincFechamento)
                            {
                                using (var FechamentoRetaguarda = ConexaoRetaguarda.Connection.CreateCommand())
                                {
                                    FechamentoRetaguarda.Transaction = Transacao;
                                    FechamentoRetaguarda.CommandText = @"UPDATE ecf_movimento SET
                                                         DataFechamento = @DataFechamento,
                                                         HoraFechamento = @HoraFechamento,
                                                         TotalSuprimento = @TotalSuprimento,
                                                         TotalSangria = @TotalSangria,
                                                         TotalEntrada = @TotalEntrada,
                                                         TotalSaida = @TotalSaida,
                                                         Saldo = @Saldo,
                                                         Status = @Status
                                                         WHERE CodigoRetaguarda = @CodigoRetaguarda;";
                                    var pDataFechamento = FechamentoRetaguarda.Parameters.AddWithValue("@DataFechamento", movimento.DataFechamento);
                                    var pHoraFechamento = FechamentoRetaguarda.Parameters.AddWithValue("@HoraFechamento", movimento.HoraFechamento);
                                    var pTotalSuprimento = FechamentoRetaguarda.Parameters.AddWithValue("@TotalSuprimento", movimento.TotalSuprimento);
                                    var pTotalSangria = FechamentoRetaguarda.Parameters.AddWithValue("@TotalSangria", movimento.TotalSangria);
                                    var pTotalEntrada = FechamentoRetaguarda.Parameters.AddWithValue("@TotalEntrada", movimento.TotalEntrada);
                                    var pTotalSaida = FechamentoRetaguarda.Parameters.AddWithValue("@TotalSaida", movimento.TotalSaida);
                                    var pSaldo = FechamentoRetaguarda.Parameters.AddWithValue("@Saldo", movimento.Saldo);
                                    var pStatus = FechamentoRetaguarda.Parameters.AddWithValue("@Status", movimento.Status);
                                    var pCodigoRetaguarda = FechamentoRetaguarda.Parameters.AddWithValue("@CodigoRetaguarda", movimento.CodigoRetaguarda);
                                    var nFechamentoRetaguarda = FechamentoRetaguarda.ExecuteNonQuery();
                                    // Zero rows changed means no server row carries this
                                    // CodigoRetaguarda. Throwing sends control to the catch, which
                                    // with an open transaction also undoes an opening insert made
                                    // earlier in this call.
                                    if (nFechamentoRetaguarda == 0)
                                    {
                                        throw new Exception(String.Format("Não foi possível localizar o movimento {0}", movimento.CodigoRetaguarda));
                                    }
                                    movimento.SincFechamento = true;
                                }
                                // Runs each time the closing stage runs, after the closing update.
                                // For each title from CarregarTitulos, it deletes the server rows
                                // that match both that title's ID and this movement's code.
                                foreach (var mv in movimento.CarregarTitulos())
                                {
                                    using (var TituloFechamentoRetaguarda = ConexaoRetaguarda.Connection.CreateCommand())
                                    {
                                        TituloFechamentoRetaguarda.CommandText = @"
                                        DELETE FROM ecf_movimento_titulo
                                        WHERE IdTitulo = @IdTitulo
                                        AND CodigoRetaguarda = @CodigoRetaguarda";
                                        TituloFechamentoRetaguarda.Parameters.AddWithValue("@IdTitulo", mv.TituloID);
                                        var pCodigoRetaguarda = TituloFechamentoRetaguarda.Parameters.AddWithValue("@CodigoRetaguarda", movimento.CodigoRetaguarda);
                                        var pValorEntrada = TituloFechamentoRetaguarda.Parameters.AddWithValue("@ValorEntrada", mv.ValorEntrada);
                                        var pValorSaida = TituloFechamentoRetaguarda.Parameters.AddWithValue("@ValorSaida", mv.ValorSaida);
                                        var pSaldo = TituloFechamentoRetaguarda.Parameters.AddWithValue("@Saldo", mv.Saldo);
                                        TituloFechamentoRetaguarda.Parameters.AddWithValue("@ValorConferencia", mv.ValorConferencia);
                                        var pValorDiferenca = TituloFechamentoRetaguarda.Parameters.AddWithValue("@ValorDiferenca", mv.ValorDiferenca);
                                        var nTituloFechamentoRetaguarda = TituloFechamentoRetaguarda.ExecuteNonQuery();

                                    }
                                }
                            }
                        }

                        // Commits the opening and closing statements together when this method
                        // began the transaction.
                        if (Transacao != null)
                        {
                            Transacao.Commit();
                        }
                    }
                    catch (Exception ex)
                    {
                        // Rolls back only when a transaction was begun here. The rethrow then
                        // skips the local flag update below.
                        if (Transacao != null)
                        {
                            Transacao.Rollback();
                        }
                        throw ex;
                    }
                }

                //SINCRONIZA LOCAL APÓS RETAGUARDA TER ACEITADO OS COMANDOS
                using (var Comando = ConexaoLocal.Connection.CreateCommand())
                {
                    // Matching on both ID and CodigoRetaguarda means the local row must already
                    // hold the code used on the server. Otherwise no row changes, and
                    // ExecuteNonQuery reports 0 without an error.
                    Comando.CommandText = @"Update ecf_movimento SET 
                    SincAbertura = @SincAbertura, 
                    SincFechamento = @SincFechamento
                    Where ID = @ID And  CodigoRetaguarda = @CodigoRetaguarda";
                    var pSincAbertura = Comando.Parameters.AddWithValue("@SincAbertura", movimento.SincAbertura);
                    var pSincFechamento = Comando.Parameters.AddWithValue("@SincFechamento", movimento.SincFechamento);
                    var pID = Comando.Parameters.AddWithValue("@ID", movimento.ID);
                    var pCodigoRetaguarda = Comando.Parameters.AddWithValue("@CodigoRetaguarda", movimento.CodigoRetaguarda);
                    Comando.ExecuteNonQuery();
                }
            }

        }

        /// <summary>
        /// Copies one sale header, its items and its receivables from the local database to the
        /// server. The server assigns a new header ID, and both child tables are written pointing
        /// at it. A sale already marked VendaSincronizada locally is skipped.
        /// </summary>
        public static void SincronizarVenda(int vendaID, bool abrirTransacao = true)
        {
            try
            {
                using (var ConexaoLocal = Conexao.Inicializar(AppInfo.Local))
                {
                    // Dapper's SingleOrDefault gives false when no row matches, so an unknown
                    // vendaID carries on; more than one matching row throws.
                    if (ConexaoLocal.Connection.Query<bool>("select VendaSincronizada from ecf_venda where ID = @ID", new { ID = vendaID }).SingleOrDefault())
                        return;

                    using (var ConexaoRetaguarda = Conexao.Inicializar(AppInfo.Servidor))
                    {
                        // Server key of the new header, used as the link in both child tables;
                        // stays 0 unless the header insert runs.
                        int nIDRetaguarda = 0;
                        // Column lists are read from the local schema without the table prefix. The
                        // server tables are assumed to share these columns.
                        var colunasECF_VendaCabecalho = buscarListaColunasTabela("ecf_venda", AppInfo.Local, false);
                        var colunasECF_VendaDetalhe   = buscarListaColunasTabela("ecf_venda_detalhe", AppInfo.Local, false);
                        var colunasECF_VendaReceber   = buscarListaColunasTabela("ecf_venda_receber", AppInfo.Local, false);

                        // Null when abrirTransacao is false, and the commit below is then skipped.
                        MySqlTransaction Transacao = null;
                        if (abrirTransacao)
                        {
                            Transacao = ConexaoRetaguarda.Connection.BeginTransaction();
                        }
                        using (var ComandoLocal = ConexaoLocal.Connection.CreateCommand())
                        {
                            // The '0' filter repeats the check above at read time. When it finds
                            // no row, the header insert is skipped.
                            ComandoLocal.CommandText = String.Format(@"select {0} from ecf_venda where ID = @ecf_venda_ID and VendaSincronizada = '0'", colunasECF_VendaCabecalho);
                            ComandoLocal.Parameters.AddWithValue("@ecf_venda_ID", vendaID);
                            using (var Atualizar = ComandoLocal.ExecuteReader())
                            {
                                if (Atualizar.Read())
                                {
                                    using (var ComandoRetaguarda = ConexaoRetaguarda.Connection.CreateCommand())
                                    {
                                        ComandoRetaguarda.CommandText = String.Format("INSERT INTO ecf_venda SET ");
                                        var colunas = dividirColunas(colunasECF_VendaCabecalho.Replace("ecf_venda.", ""));
                                        for (var x = 0; x <= colunas.Length - 1; x++)
                                        {
                                            // The local ID is left out, so the server generates
                                            // its own key for the header. CodigoUnicoVenda and
                                            // VendaSincronizada are set after the loop.
                                            if (colunas[x] == "ID" || colunas[x] == "CodigoUnicoVenda" || colunas[x] == "VendaSincronizada")
                                            {
                                                ComandoRetaguarda.CommandText += "";
                                                continue;
                                            }
                                            // Every kept column is followed by a comma, so the
                                            // fixed tail can be appended directly. Example:
                                            // columns ID,X,CodigoUnicoVenda,VendaSincronizada give
                                            // "INSERT INTO ecf_venda SET X = @X,CodigoUnicoVenda =
                                            // @CodigoUnicoVenda, VendaSincronizada = '1';select
                                            // LAST_INSERT_ID() as ID".
                                            ComandoRetaguarda.CommandText += colunas[x] + " = @" + colunas[x] + ",";
                                            var pParametro = ComandoRetaguarda.Parameters.AddWithValue(colunas[x], Atualizar[colunas[x]]);
                                        }
                                        // VendaSincronizada is forced to '1' on the server copy,
                                        // and CodigoUnicoVenda is bound by name instead of through
                                        // the column loop.
                                        ComandoRetaguarda.CommandText += String.Format("CodigoUnicoVenda = @CodigoUnicoVenda, VendaSincronizada = '1';select LAST_INSERT_ID() as ID");
                                        ComandoRetaguarda.Parameters.AddWithValue("@CodigoUnicoVenda", Atualizar["CodigoUnicoVenda"]);

                                        var necf_venda = ComandoRetaguarda.ExecuteNonQuery();
                                        // LastInsertedId is the key generated by this command's
                                        // insert. It is a long and is cast to int for the child
                                        // rows.
                                        nIDRetaguarda = (int)ComandoRetaguarda.LastInsertedId;

                                    }
                                }
                                // Closes the reader before the next command on ConexaoLocal runs,
                                // since MySQL allows one open reader per connection.
                                Atualizar.Close();
                            }
                        }
                        //Itens da venda
                        using (var ComandoLocal = ConexaoLocal.Connection.CreateCommand())
                        {
                            // Items are found by the local header ID vendaID. Every column,
                            // including each item's own ID, is copied as read, except the header
                            // link.
                            ComandoLocal.CommandText = String.Format(@"select {0} from ecf_venda_detalhe where ECF_VendaCabecalho_ID = @ecf_venda_ID;", colunasECF_VendaDetalhe);
                            ComandoLocal.Parameters.AddWithValue("@ecf_venda_ID", vendaID);
                            using (var Atualizar = ComandoLocal.ExecuteReader())
                            {
                                while (Atualizar.Read())
                                {
                                    // Inserts go through ConexaoRetaguarda, a different
                                    // connection, so they can run while the local reader is still
                                    // open.
                                    using (var ComandoRetaguarda = ConexaoRetaguarda.Connection.CreateCommand())
                                    {
                                        ComandoRetaguarda.CommandText = String.Format("INSERT INTO ecf_venda_detalhe SET ");
                                        var colunas = dividirColunas(colunasECF_VendaDetalhe.Replace("ecf_venda_detalhe.", ""));
                                        for (var x = 0; x <= colunas.Length - 1; x++)
                                        {
                                            ComandoRetaguarda.CommandText += colunas[x] + " = @" + colunas[x];
                                            if (x < colunas.Length - 1)
                                            {
                                                ComandoRetaguarda.CommandText += ",";
                                            }
                                            // The header link is swapped for the server's key. For
                                            // example, local header 7 saved on the server as 120
                                            // gives items with ECF_VendaCabecalho_ID 120.
                                            if (colunas[x] == "ECF_VendaCabecalho_ID")
                                            {
                                                var pParametro = ComandoRetaguarda.Parameters.AddWithValue(colunas[x], nIDRetaguarda);

                                            }
                                            else
                                            {
                                                ComandoRetaguarda.Parameters.AddWithValue(colunas[x], Atualizar[colunas[x]]);
                                            }
                                        }
                                        var nECF_Venda_Itens = ComandoRetaguarda.ExecuteNonQuery();
                                    }
                                }
                                Atualizar.Close();
                            }
                        }
                        //Itens Financeiros
                        using (var ComandoLocal = ConexaoLocal.Connection.CreateCommand())
                        {
                            // Same pattern as the items. Receivables link to the header through
                            // ecf_venda_ID, which is swapped for the server key below.
                            ComandoLocal.CommandText = String.Format(@"select {0} from ecf_venda_receber where ecf_venda_ID = @ecf_venda_ID;", colunasECF_VendaReceber);
                            ComandoLocal.Parameters.AddWithValue("@ecf_venda_ID", vendaID);
                            using (var Atualizar = ComandoLocal.ExecuteReader())
                            {
                                while (Atualizar.Read())
                                {
                                    using (var ComandoRetaguarda = ConexaoRetaguarda.Connection.CreateCommand())
                                    {
                                        ComandoRetaguarda.CommandText = String.Format("INSERT INTO ecf_venda_receber SET ");
                                        var colunas = dividirColunas(colunasECF_VendaReceber.Replace("ecf_venda_receber.", ""));
                                        for (var x = 0; x <= colunas.Length - 1; x++)
                                        {
                                            ComandoRetaguarda.CommandText += colunas[x] + " = @" + colunas[x];
                                            if (x < colunas.Length - 1)
                                            {
                                                ComandoRetaguarda.CommandText += ",";
                                            }
                                            // Points each receivable at the server's header row
                                            // instead of the local vendaID.
                                            if (colunas[x] == "ecf_venda_ID")
                                            {
                                                ComandoRetaguarda.Parameters.AddWithValue(colunas[x], nIDRetaguarda);
                                            }
                                            else
                                            {
                                                ComandoRetaguarda.Parameters.AddWithValue(colunas[x], Atualizar[colunas[x]]);
                                            }
                                        }
                                        var nECF_VendaReceber = ComandoRetaguarda.ExecuteNonQuery();
                                    }
                                }
                                Atualizar.Close(  );
                            }
                        }
                        // Commits the header, items and receivables together when the transaction
                        // was begun here.
                        if (Transacao != null)
                        {
                            Transacao.Commit();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Instance entry point that forwards to the static SincronizarVenda; the instance's own
        /// fields are not used.
        /// </summary>
        public void SincVenda(int vendaID, bool abrirTransacao = true)
        {
            PDV.Modelos.Sincronizacao.SincronizarVenda(vendaID, abrirTransacao);
        }

    }
}
