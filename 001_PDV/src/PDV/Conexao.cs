/*
 * Wraps one MySQL connection for the application. Set Servidor, then call Inicializar to build the
 * connection string through Util.GetConnectionString and open the connection. Transacao,
 * ExecutarQuery and Sum all use that open connection, so they must come after Inicializar. Dispose
 * closes and releases it.
 */
using System;
using System.Data.Common;
using MySql.Data.MySqlClient;

namespace PDV
{
    public class Conexao : IDisposable
    {
        private MySqlConnection _mySqlConnection;
        private string _servidor;

        public Conexao()
        {
        }

        public string Servidor
        {
            get => _servidor;
            set => _servidor = value;
        }

        public MySqlConnection Connection => _mySqlConnection;


        /// <summary>
        /// Adds fixed driver options to the base string. Passing false leaves out the database, so
        /// a server without the pdv schema can still be reached.
        /// </summary>
        private string StringConexao(bool incluirBancoDados = true)
        {
            var bancoDados = incluirBancoDados ? "pdv" : "";
            return Util.GetConnectionString(Servidor, bancoDados) +
                   ";SslMode=Preferred;Persist Security Info=True;allowuservariables=True;Allow Zero Datetime=true;Convert Zero Datetime=True";
        }


        public void Inicializar(bool incluirBancoDados = true)
        {
            _mySqlConnection = new MySqlConnection(StringConexao(incluirBancoDados));
            _mySqlConnection.Open();
        }

        /// <summary>
        /// Sets the server and opens the connection in one call, for use in a using block.
        /// </summary>
        public static Conexao Inicializar(string servidor)
        {
            var conexao = new Conexao {Servidor = servidor};
            conexao.Inicializar();
            return conexao;
        }

        public MySqlTransaction Transacao()
        {
            return _mySqlConnection.BeginTransaction();
        }

        public int ExecutarQuery(string querySQL)
        {
            var cmdSQL = _mySqlConnection.CreateCommand();
            cmdSQL.CommandText = querySQL;

            return cmdSQL.ExecuteNonQuery();
        }

        /// <summary>
        /// A SUM over no rows gives NULL, which comes back as DBNull and becomes 0. For example,
        /// summing a table with a filter that matches nothing returns 0m.
        /// </summary>
        public decimal Sum(string tabela, string campoSomar, string filtro = "")
        {
            using (var cmdSQL = _mySqlConnection.CreateCommand())
            {
                cmdSQL.CommandText = string.Format("SELECT SUM({0}) FROM {1}", campoSomar, tabela);
                if (!string.IsNullOrEmpty(filtro))
                    cmdSQL.CommandText += string.Format(" WHERE {0}", filtro);
                var resultado = cmdSQL.ExecuteScalar();
                return resultado is DBNull ? 0m : Convert.ToDecimal(resultado);
            }
        }

        /// <summary>
        /// The null check makes disposing a Conexao whose Inicializar was never called a no-op.
        /// </summary>
        public void Dispose()
        {
            if (_mySqlConnection != null)
            {
                _mySqlConnection.Close();
                _mySqlConnection.Dispose();
            }
        }
    }
}
