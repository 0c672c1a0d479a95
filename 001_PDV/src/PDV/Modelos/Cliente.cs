/*
 * Holds one customer record and loads customers from MySQL. CarregarListaClientes opens a
 * connection, selects every customer joined to its city by IBGE code, and can narrow the result
 * with a caller-supplied SQL condition. Each row becomes a Cliente through Preechimento. The
 * properties are plain get/set wrappers over the private fields with no validation, so values
 * arrive exactly as the database or caller supplies them.
 */
using MySql.Data.MySqlClient;
using System;
using System.Collections.Generic;

namespace PDV.Modelos
{
    public class Cliente
    {
        /// <summary>
        /// Campo ID
        /// </summary>
        private int _id;

        /// <summary>
        /// Campo TipoPessoa
        /// </summary>
        private string _tipoPessoa;

        /// <summary>
        /// Campo NomeFantasia
        /// </summary>
        private string _nomeFantasia;

        /// <summary>
        /// Campo RazaoSocial
        /// </summary>
        private string _razaoSocial;

        /// <summary>
        /// Campo CPNJCPF
        /// </summary>
        private string _CNPJ_CPF;

        /// <summary>
        /// Campo IERG
        /// </summary>
        private string _IE_RG;

        /// <summary>
        /// Campo Logradouro
        /// </summary>
        private string _logradouro;

        /// <summary>
        /// Campo Numero
        /// </summary>
        private string _numero;

        /// <summary>
        /// Campo Bairro
        /// </summary>
        private string _bairro;

        /// <summary>
        /// Campo CidadeNome
        /// </summary>
        private string _cidadeNome;

        /// <summary>
        /// Campo CidadeID
        /// </summary>
        private int _cidadeID;

        /// <summary>
        /// Campo UF
        /// </summary>
        private string _UF;

        /// <summary>
        /// Campo Inativo
        /// </summary>
        private bool _inativo;


        /// <summary>
        /// Campo CEP
        /// </summary>
        private string _CEP;

        /// <summary>
        /// Leaves every field at its default (0, null or false). Preechimento fills the instance
        /// through an object initializer.
        /// </summary>
        public Cliente()
        {

        }

        /// <summary>
        /// Id do cliente
        /// </summary>
        public int ID
        {
            get
            {
                return _id;
            }
            set
            {
                _id = value;
            }
        }

        /// <summary>
        /// Copied as text from CliTipoPessoa; nothing limits it to particular values.
        /// </summary>
        public string TipoPessoa
        {
            get
            {
                return _tipoPessoa;
            }
            set
            {
                _tipoPessoa = value;
            }
        }

        public string NomeFantasia
        {
            get
            {
                return _nomeFantasia;
            }
            set
            {
                _nomeFantasia = value;
            }
        }

        public string RazaoSocial
        {
            get
            {
                return _razaoSocial;
            }
            set
            {
                _razaoSocial = value;
            }
        }

        /// <summary>
        /// Filled from CliCNPJCPF with no formatting or check-digit validation, so either document
        /// number appears exactly as stored.
        /// </summary>
        public string CNPJ_CPF
        {
            get
            {
                return _CNPJ_CPF;
            }
            set
            {
                _CNPJ_CPF = value;
            }
        }

        public string IE_RG
        {
            get
            {
                return _IE_RG;
            }
            set
            {
                _IE_RG = value;
            }
        }

        public string Logradouro
        {
            get
            {
                return _logradouro;
            }
            set
            {
                _logradouro = value;
            }
        }

        public string Numero
        {
            get
            {
                return _numero;
            }
            set
            {
                _numero = value;
            }
        }

        public string Bairro
        {
            get
            {
                return _bairro;
            }
            set
            {
                _bairro = value;
            }
        }

        /// <summary>
        /// Comes from the joined Cidades row. When CliCidadeIBGE matches no city, the LEFT JOIN
        /// yields NULL, which Convert.ToString turns into an empty string.
        /// </summary>
        public string CidadeNome
        {
            get
            {
                return _cidadeNome;
            }
            set
            {
                _cidadeNome = value;
            }
        }


        /// <summary>
        /// A value of 0 means the customer has no matching city row; see Preechimento.
        /// </summary>
        public int CidadeID
        {
            get
            {
                return _cidadeID;
            }
            set
            {
                _cidadeID = value;
            }
        }

        /// <summary>
        /// Also read from Cidades, so it is empty for a customer without a matching city.
        /// </summary>
        public string UF
        {
            get
            {
                return _UF;
            }
            set
            {
                _UF = value;
            }
        }


        /// <summary>
        /// Set through Convert.ToBoolean. For a numeric column, nonzero reads as true and zero as
        /// false, and a NULL in CliInativo makes the conversion throw.
        /// </summary>
        public bool Inativo
        {
            get
            {
                return _inativo;
            }
            set
            {
                _inativo = value;
            }
        }

        public string CEP
        {
            get
            {
                return _CEP;
            }
            set
            {
                _CEP = value;
            }
        }


        /// <summary>
        /// Maps the current row of an open reader into a new Cliente by column name, so the SELECT
        /// in CarregarListaClientes must keep returning every name used here. Text columns go
        /// through Convert.ToString, which gives an empty string for a database NULL. Integer and
        /// boolean conversions throw InvalidCastException on NULL instead, so CidadeID, which the
        /// LEFT JOIN can leave NULL, is tested for DBNull and mapped to 0. ID and CliInativo are
        /// converted without that test.
        /// </summary>
        private static Cliente Preechimento(MySqlDataReader reader)
        {
            var cliente = new Cliente
            {
                ID = Convert.ToInt32(reader["CliID"]),
                TipoPessoa = Convert.ToString(reader["CliTipoPessoa"]),
                CNPJ_CPF = Convert.ToString(reader["CliCNPJCPF"]),
                IE_RG = Convert.ToString(reader["CliIERG"]),
                NomeFantasia = Convert.ToString(reader["CliNomeFantasia"]),
                RazaoSocial = Convert.ToString(reader["CliRazaoSocial"]),
                Logradouro = Convert.ToString(reader["CliLogradouro"]),
                Numero = Convert.ToString(reader["CliNumero"]),
                Bairro = Convert.ToString(reader["CliBairro"]),
                CidadeNome = Convert.ToString(reader["CidadeNome"]),
                CidadeID = reader["CidadeID"] is DBNull ? 0 : Convert.ToInt32(reader["CidadeID"]),
                UF = Convert.ToString(reader["UF"]),
                Inativo = Convert.ToBoolean(reader["CliInativo"]),
                CEP = Convert.ToString(reader["CliCEP"]),
            };
            return cliente;
        }

        /// <summary>
        /// Returns an empty list when no row matches. Rows are added in the order the reader
        /// returns them, since the query has no ORDER BY.
        /// </summary>
        public static List<Cliente> CarregarListaClientes(string filtro = "")
        {
            List<Cliente> lista = new List<Cliente>();
            // The using blocks dispose the connection wrapper, the command and the reader, even
            // when reading throws.
            using (var conexao = Conexao.Inicializar(AppInfo.Local))
            {
                using (MySqlCommand cmd = conexao.Connection.CreateCommand())
                {
                    // The LEFT JOIN keeps customers whose CliCidadeIBGE has no matching Cidades
                    // row, and their city columns come back NULL. The padding spaces, tabs and
                    // line breaks only shape the text and do not change the query.
                    cmd.CommandText = "SELECT	                           " + Environment.NewLine +
                                      "	   Clie.CliID	                " + Environment.NewLine +
                                      "	  ,Clie.CliTipoPessoa	        " + Environment.NewLine +
                                      "	  ,Clie.CliCNPJCPF	            " + Environment.NewLine +
                                      "	  ,Clie.CliIERG	                " + Environment.NewLine +
                                      "	  ,Clie.CliNomeFantasia	        " + Environment.NewLine +
                                      "	  ,Clie.CliRazaoSocial	        " + Environment.NewLine +
                                      "	  ,Clie.CliLogradouro	        " + Environment.NewLine +
                                      "	  ,Clie.CliNumero	            " + Environment.NewLine +
                                      "	  ,Clie.CliBairro	            " + Environment.NewLine +
                                      "	  ,Cid.CidadeNome	            " + Environment.NewLine +
                                      "	  ,Clie.CliCidadeIBGE	        " + Environment.NewLine +
                                      "	  ,Cid.CidadeID	                " + Environment.NewLine +
                                      "	  ,Cid.UF	                    " + Environment.NewLine +
                                      "	  ,Clie.CliInativo	            " + Environment.NewLine +
                                      "	  ,Clie.CliCEP	                " + Environment.NewLine +
                                      "FROM Cliente Clie	                " + Environment.NewLine +
                                      "LEFT JOIN Cidades Cid ON	        " + Environment.NewLine +
                                      "	  Clie.CliCidadeIBGE = Cid.CidadeIBGE";
                    // filtro is raw SQL placed after WHERE, so its column names must use the
                    // aliases Clie and Cid. For example, "Clie.CliInativo = 0" makes the query end
                    // with "WHERE Clie.CliInativo = 0". A null or empty filtro skips the WHERE and
                    // loads all customers.
                    if (!string.IsNullOrEmpty(filtro))
                    {
                        cmd.CommandText += Environment.NewLine + " WHERE " + filtro;
                    }
                    using (var dataReader = cmd.ExecuteReader())
                    {
                        while (dataReader.Read())
                        {
                            lista.Add(Preechimento(dataReader));
                        }
                    }
                }
            }
            return lista;
        }
    }
}
