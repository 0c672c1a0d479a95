/*
 * Holds the single row of the Configuracao table as one object, loading it and writing it back
 * with MySQL commands on the connection that Conexao.Inicializar opens for AppInfo.Local.
 * GetConfiguracao builds an instance from the first row, or returns a blank one when the table is
 * empty. Salvar then inserts when ID is 0 and updates by ID otherwise, copying the generated key
 * back into ID after an insert. Two computed properties turn stored text into library enums: CRT
 * reads the first character of RegimeTributario and TipoAmbiente reads the first two characters of
 * NFCeAmbiente.
 */
using System;
using System.Drawing.Imaging;
using DFe.Classes.Flags;
using DFe.Utils;
using FastReport.Utils;
using MySql.Data.MySqlClient;
using NFe.Classes.Informacoes.Emitente;
using NFe.Utils;
using NFe.Utils.Email;
using NFe.Utils.NFe;

namespace PDV.Modelos
{
    /// <summary>
    /// One instance mirrors one table row, and its ID decides whether Salvar inserts or updates.
    /// </summary>
    public class Configuracao
    {
        public Configuracao() { }

        #region Propriedades Mapeadas
        /// <summary>
        /// Stays 0 when GetConfiguracao finds no row; Salvar treats 0 as not yet stored and fills
        /// it from LAST_INSERT_ID after a successful insert.
        /// </summary>
        public int ID { get; set; }
        public string CNPJ { get; set; }
        public string IE { get; set; }
        public string NomeFantasia { get; set; }
        public string RazaoSocial { get; set; }
        public string Logradouro { get; set; }
        public string Numero { get; set; }
        public string Bairro { get; set; }
        public string UF { get; set; }
        public string CEP { get; set; }
        public int CidadeCodigo { get; set; }
        public string CidadeNome { get; set; }
        public string Telefone { get; set; }
        public string Celular { get; set; }
        /// <summary>
        /// Only its first character is interpreted, by CRT; the rest of the text is ignored there.
        /// </summary>
        public string RegimeTributario { get; set; }
        public int ClientePadraoID { get; set; }
        public string ImpressoraModelo { get; set; }
        public string ImpressoraPorta { get; set; }
        public int ImpressoraTimeout { get; set; }
        public int ImpressoraVelocidade { get; set; }
        public string BalancaModelo { get; set; }
        public string BalancaPorta { get; set; }
        public int BalancaTimeout { get; set; }
        public int BalancaVelocidade { get; set; }
        public bool BalancaCapturaAuto { get; set; }
        /// <summary>
        /// Scale library (a BibliotecaBalancaEnum name); not a Configuracao column, so it keeps SharpBal.
        /// </summary>
        public string BalancaBiblioteca { get; set; } = nameof(PDV.Enums.BibliotecaBalancaEnum.SharpBal);
        public string NFCeCertificado { get; set; }
        /// <summary>
        /// TipoAmbiente needs at least two characters here: a null or one-character value makes
        /// Substring throw when that property is read.
        /// </summary>
        public string NFCeAmbiente { get; set; }
        public string NFCeIDCSC { get; set; }
        public string NFCeNumeroCSC { get; set; }
        public int BalancaPrefixo { get; set; }
        public string BalancaOrigemCodigo { get; set; }
        public string BalancaTipoCaptura { get; set; }
        public int BalancaTamanhoCodigo { get; set; }
        public int VersaoDB { get; set; }
        /// <summary>
        /// ConferirCaixa through DiasCarenciaInadimplencia are loaded by GetConfiguracao but appear
        /// in neither the INSERT nor the UPDATE in Salvar, so changes made to them on the object
        /// are not written back.
        /// </summary>
        public bool ConferirCaixa { get; set; }
        public bool ConsultarLimiteCredito { get; set; }
        public bool ConsultarInadimplente { get; set; }
        public int DiasCarenciaInadimplencia { get; set; }
        public bool ExibirRetornoNFCe { get; set; }

        #endregion

        /// <summary>
        /// Obtém o Código da Regime Tributário de forma simplificada
        /// </summary>
        public CRT CRT
        {
            get
            {
                // Starts at 0 so empty text, or a first character that is not a digit (TryParse
                // then writes 0), falls to the default branch.
                var regime = 0;
                if (!String.IsNullOrEmpty(RegimeTributario))
                    Int32.TryParse(RegimeTributario.Substring(0, 1), out regime);

                // A value such as "3 - x" parses 3 and yields RegimeNormal, and "2..." yields
                // SimplesNacionalExcessoSublimite. A "1...", an unlisted digit such as 4, or no
                // value at all yields SimplesNacional.
                switch (regime)
                {
                    case 1: return CRT.SimplesNacional;
                    case 2: return CRT.SimplesNacionalExcessoSublimite;
                    case 3: return CRT.RegimeNormal;
                    default: return CRT.SimplesNacional;
                }
            }
        }

        /// <summary>
        /// Compares the first two characters, a digit and a space, with "1 ": "1 - x" gives
        /// Producao, while "2 - x" or "1-x" (no space) gives Homologacao, so only that exact prefix
        /// selects production.
        /// </summary>
        public TipoAmbiente TipoAmbiente => NFCeAmbiente.Substring(0, 2) == "1 " ? TipoAmbiente.Producao : TipoAmbiente.Homologacao;

        /// <summary>
        /// Cria um Parametro
        /// </summary>
        private MySqlParameter Parametro(string nome, object valor)
        {
            return new MySqlParameter(nome, valor);
        }

        /// <summary>
        /// Carrega os Dados da Configuração do Sistema
        /// </summary>
        public static Configuracao GetConfiguracao()
        {
            try
            {
                // Returned as is when the query yields no row, so callers get ID 0, null strings,
                // zero numbers, false flags and the SharpBal default for BalancaBiblioteca.
                var c = new Configuracao();

                using (Conexao db = Conexao.Inicializar(AppInfo.Local))
                {
                    MySqlCommand cmd = db.Connection.CreateCommand();
                    // LIMIT 1 reads only one row; with no ORDER BY, which row that is when the
                    // table holds several is left to MySQL.
                    cmd.CommandText = @"SELECT ID,`CNPJ`,`IE`,`NomeFantasia`,`RazaoSocial`,`Logradouro`,`Numero`,`Bairro`,`UF`,`CEP`,CidadeNome,CidadeCodigo,`Telefone`,`Celular`,`RegimeTributario`,ClientePadraoID,ImpressoraModelo,ImpressoraPorta,ImpressoraTimeout,ImpressoraVelocidade,BalancaModelo,BalancaPorta,BalancaTimeout,BalancaVelocidade,BalancaCapturaAuto,NFCeCertificado,NFCeAmbiente,NFCeIDCSC,NFCeNumeroCSC,BalancaPrefixo,BalancaTipoCaptura,BalancaTamanhoCodigo,BalancaOrigemCodigo,VersaoDB,ConferirCaixa,ConsultarLimiteCredito,ConsultarInadimplente,DiasCarenciaInadimplencia,ExibirRetornoNFCe FROM Configuracao LIMIT 1";
                    MySqlDataReader r = cmd.ExecuteReader();
                    // Read returns false on an empty result, leaving c with its defaults;
                    // otherwise only the first row is copied.
                    if (r != null)
                        if (r.Read())
                        {
                            // Convert.ToInt32 and Convert.ToBoolean throw InvalidCastException on
                            // DBNull, so every numeric and flag column except ClientePadraoID must
                            // be non-NULL or loading fails.
                            c.ID = Convert.ToInt32(r["ID"]);
                            // Convert.ToString maps a NULL column (DBNull) to an empty string, so
                            // text columns load as "" rather than null or an exception.
                            c.CNPJ = Convert.ToString(r["CNPJ"]);
                            c.IE = Convert.ToString(r["IE"]);
                            c.NomeFantasia = Convert.ToString(r["NomeFantasia"]);
                            c.RazaoSocial = Convert.ToString(r["RazaoSocial"]);
                            c.Logradouro = Convert.ToString(r["Logradouro"]);
                            c.Numero = Convert.ToString(r["Numero"]);
                            c.Bairro = Convert.ToString(r["Bairro"]);
                            c.UF = Convert.ToString(r["UF"]);
                            c.CEP = Convert.ToString(r["CEP"]);
                            c.CidadeNome = Convert.ToString(r["CidadeNome"]);
                            c.CidadeCodigo = Convert.ToInt32(r["CidadeCodigo"]);
                            c.Telefone = Convert.ToString(r["Telefone"]);
                            c.Celular = Convert.ToString(r["Celular"]);
                            c.RegimeTributario = Convert.ToString(r["RegimeTributario"]);
                            // The only column checked for NULL: a missing default client becomes 0
                            // instead of throwing.
                            c.ClientePadraoID = r["ClientePadraoID"] is DBNull ? 0 : Convert.ToInt32(r["ClientePadraoID"]);
                            c.ImpressoraModelo = Convert.ToString(r["ImpressoraModelo"]);
                            c.ImpressoraPorta = Convert.ToString(r["ImpressoraPorta"]);
                            c.ImpressoraTimeout = Convert.ToInt32(r["ImpressoraTimeout"]);
                            c.ImpressoraVelocidade = Convert.ToInt32(r["ImpressoraVelocidade"]);
                            c.BalancaModelo = Convert.ToString(r["BalancaModelo"]);
                            c.BalancaPorta = Convert.ToString(r["BalancaPorta"]);
                            c.BalancaTimeout = Convert.ToInt32(r["BalancaTimeout"]);
                            c.BalancaVelocidade = Convert.ToInt32(r["BalancaVelocidade"]);
                            // Flags go through Convert.ToBoolean, which turns a numeric 0 into
                            // false and any other number into true.
                            c.BalancaCapturaAuto = Convert.ToBoolean(r["BalancaCapturaAuto"]);
                            c.NFCeCertificado = Convert.ToString(r["NFCeCertificado"]);
                            c.NFCeAmbiente = Convert.ToString(r["NFCeAmbiente"]);
                            c.NFCeIDCSC = Convert.ToString(r["NFCeIDCSC"]);
                            c.NFCeNumeroCSC = Convert.ToString(r["NFCeNumeroCSC"]);
                            c.BalancaPrefixo = Convert.ToInt32(r["BalancaPrefixo"]);
                            c.BalancaTipoCaptura = Convert.ToString(r["BalancaTipoCaptura"]);
                            c.BalancaTamanhoCodigo = Convert.ToInt32(r["BalancaTamanhoCodigo"]);
                            c.BalancaOrigemCodigo = Convert.ToString(r["BalancaOrigemCodigo"]);
                            c.VersaoDB = Convert.ToInt32(r["VersaoDB"]);
                            c.ConferirCaixa = Convert.ToBoolean(r["ConferirCaixa"]);
                            c.ConsultarLimiteCredito = Convert.ToBoolean(r["ConsultarLimiteCredito"]);
                            c.ConsultarInadimplente = Convert.ToBoolean(r["ConsultarInadimplente"]);
                            c.DiasCarenciaInadimplencia = Convert.ToInt32(r["DiasCarenciaInadimplencia"]);
                            c.ExibirRetornoNFCe = Convert.ToBoolean(r["ExibirRetornoNFCe"]);
                        }
                }

                return c;

            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Salva os dados de configuração do sistema
        /// </summary>
        public void Salvar()
        {
            // Each call opens its own connection. The INSERT and the LAST_INSERT_ID query below
            // must share it, because MySQL reports the last generated key per connection.
            using (Conexao db = Conexao.Inicializar(AppInfo.Local))
            {
                using (MySqlCommand cmd = db.Connection.CreateCommand())
                {
                    // ID 0 means the object is not stored yet, so it inserts; any other value
                    // updates the row with that ID.
                    if (ID == 0)
                    {
                        // ID is omitted so the table generates it; the column list matches the
                        // columns set by the UPDATE branch.
                        cmd.CommandText = @"INSERT INTO Configuracao (CNPJ,IE,NomeFantasia,RazaoSocial,Logradouro,Numero,Bairro,UF,CEP,CidadeNome,CidadeCodigo,Telefone,Celular,RegimeTributario,ClientePadraoID,ImpressoraModelo,ImpressoraPorta,ImpressoraTimeout,ImpressoraVelocidade,BalancaModelo,BalancaPorta,BalancaTimeout,BalancaVelocidade,BalancaCapturaAuto,NFCeCertificado,NFCeAmbiente,NFCeIDCSC,NFCeNumeroCSC,BalancaPrefixo,BalancaTipoCaptura,BalancaTamanhoCodigo,BalancaOrigemCodigo,VersaoDB,ExibirRetornoNFCe)
	VALUES (@CNPJ,@IE,@NomeFantasia,@RazaoSocial,@Logradouro,@Numero,@Bairro,@UF,@CEP,@CidadeNome,@CidadeCodigo,@Telefone,@Celular,@RegimeTributario,@ClientePadraoID,@ImpressoraModelo,@ImpressoraPorta,@ImpressoraTimeout,@ImpressoraVelocidade,@BalancaModelo,@BalancaPorta,@BalancaTimeout,@BalancaVelocidade,@BalancaCapturaAuto,@NFCeCertificado,@NFCeAmbiente,@NFCeIDCSC,@NFCeNumeroCSC,@BalancaPrefixo,@BalancaTipoCaptura,@BalancaTamanhoCodigo,@BalancaOrigemCodigo,@VersaoDB,@ExibirRetornoNFCe)";
                    }
                    else
                    {
                        cmd.CommandText =
                            @"UPDATE Configuracao SET CNPJ=@CNPJ,IE=@IE,NomeFantasia=@NomeFantasia,RazaoSocial=@RazaoSocial," +
                            "Logradouro=@Logradouro,Numero=@Numero,Bairro=@Bairro,UF=@UF,CEP=@CEP,`CidadeNome`=@CidadeNome,`CidadeCodigo`=@CidadeCodigo,Telefone=@Telefone,Celular=@Celular," +
                            "RegimeTributario=@RegimeTributario,ClientePadraoID=@ClientePadraoID,ImpressoraModelo=@ImpressoraModelo,ImpressoraPorta=@ImpressoraPorta," +
                            "ImpressoraTimeout=@ImpressoraTimeout,ImpressoraVelocidade=@ImpressoraVelocidade,BalancaModelo=@BalancaModelo,BalancaPorta=@BalancaPorta," +
                            "BalancaTimeout=@BalancaTimeout,BalancaVelocidade=@BalancaVelocidade,BalancaCapturaAuto=@BalancaCapturaAuto,NFCeCertificado=@NFCeCertificado,NFCeAmbiente=@NFCeAmbiente," +
                            "NFCeIDCSC=@NFCeIDCSC,NFCeNumeroCSC=@NFCeNumeroCSC,BalancaPrefixo=@BalancaPrefixo,BalancaTipoCaptura=@BalancaTipoCaptura,`BalancaTamanhoCodigo`=@BalancaTamanhoCodigo,BalancaOrigemCodigo=@BalancaOrigemCodigo,`VersaoDB`=@VersaoDB,ExibirRetornoNFCe=@ExibirRetornoNFCe WHERE ID=@ID";
                        // @ID is bound only here because the INSERT text has no @ID placeholder.
                        cmd.Parameters.AddWithValue("@ID", ID);
                    }
                    // Parameters are matched by name, so their order here need not follow the
                    // column order in the SQL text; for example, @ClientePadraoID is bound after
                    // the printer values.
                    cmd.Parameters.AddWithValue("@CNPJ", CNPJ);
                    cmd.Parameters.AddWithValue("@IE", IE);
                    cmd.Parameters.AddWithValue("@NomeFantasia", NomeFantasia);
                    cmd.Parameters.AddWithValue("@RazaoSocial", RazaoSocial);
                    cmd.Parameters.AddWithValue("@Logradouro", Logradouro);
                    cmd.Parameters.AddWithValue("@Numero", Numero);
                    cmd.Parameters.AddWithValue("@Bairro", Bairro);
                    cmd.Parameters.AddWithValue("@UF", UF);
                    cmd.Parameters.AddWithValue("@CEP", CEP);
                    cmd.Parameters.AddWithValue("@CidadeNome", CidadeNome);
                    cmd.Parameters.AddWithValue("@CidadeCodigo", CidadeCodigo);
                    cmd.Parameters.AddWithValue("@Telefone", Telefone);
                    cmd.Parameters.AddWithValue("@Celular", Celular);
                    cmd.Parameters.AddWithValue("@RegimeTributario", RegimeTributario);
                    cmd.Parameters.AddWithValue("@ImpressoraModelo", ImpressoraModelo);
                    cmd.Parameters.AddWithValue("@ImpressoraPorta", ImpressoraPorta);
                    cmd.Parameters.AddWithValue("@ImpressoraTimeout", ImpressoraTimeout);
                    cmd.Parameters.AddWithValue("@ImpressoraVelocidade", ImpressoraVelocidade);
                    cmd.Parameters.AddWithValue("@ClientePadraoID", ClientePadraoID);
                    cmd.Parameters.AddWithValue("@BalancaTipoCaptura", BalancaTipoCaptura);
                    cmd.Parameters.AddWithValue("@BalancaModelo", BalancaModelo);
                    cmd.Parameters.AddWithValue("@BalancaPorta", BalancaPorta);
                    cmd.Parameters.AddWithValue("@BalancaTimeout", BalancaTimeout);
                    cmd.Parameters.AddWithValue("@BalancaVelocidade", BalancaVelocidade);
                    cmd.Parameters.AddWithValue("@BalancaCapturaAuto", BalancaCapturaAuto);
                    cmd.Parameters.AddWithValue("@NFCeCertificado", NFCeCertificado);
                    cmd.Parameters.AddWithValue("@NFCeAmbiente", NFCeAmbiente);
                    cmd.Parameters.AddWithValue("@NFCeIDCSC", NFCeIDCSC);
                    cmd.Parameters.AddWithValue("@NFCeNumeroCSC", NFCeNumeroCSC);
                    cmd.Parameters.AddWithValue("@BalancaPrefixo", BalancaPrefixo);
                    cmd.Parameters.AddWithValue("@BalancaOrigemCodigo", BalancaOrigemCodigo);
                    cmd.Parameters.AddWithValue("@BalancaTamanhoCodigo", BalancaTamanhoCodigo);
                    cmd.Parameters.AddWithValue("@VersaoDB", VersaoDB);
                    cmd.Parameters.AddWithValue("@ExibirRetornoNFCe", ExibirRetornoNFCe);

                    // An UPDATE whose ID matches no row affects 0 rows, leaving the table and ID
                    // unchanged without raising an error.
                    if (cmd.ExecuteNonQuery() > 0)
                    {
                        // ID is still 0 only on the insert path, so this reads back the key of the
                        // row just inserted.
                        if (ID == 0)
                        {
                            using (MySqlCommand cmd2 = db.Connection.CreateCommand())
                            {
                                cmd2.CommandText = "SELECT LAST_INSERT_ID()";
                                // Once ID is set, later Salvar calls on this same object take the
                                // UPDATE path instead of inserting a second row.
                                ID = Convert.ToInt32(cmd2.ExecuteScalar());
                            }
                        }
                    }
                }
            }
        }
    }
}
