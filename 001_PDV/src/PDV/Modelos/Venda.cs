/*
 * Loads, creates and updates one sale row in the local MySQL `venda` table, and reads the sale's
 * payment rows (`vendapag`) and item rows (`vendaitem`). CarregarVenda and NovaVenda are static
 * and return a Venda built from a row. The instance methods use the ID property as their key, so
 * they need an object whose ID came from an existing row. Each database method opens its own
 * connection through Conexao.Inicializar(AppInfo.Local) and disposes it before returning, so no
 * connection or transaction is shared between calls. Reads map columns to properties with Convert
 * calls or the ToInt extension, and writes bind MySQL "?name" parameters.
 */
using System;
using System.Collections.Generic;
using MySql.Data.MySqlClient;
using System.Windows.Forms;
using Dapper;

namespace PDV.Modelos
{
    /// <summary>
    /// Mutable record of one sale: totals, fiscal document data, a snapshot of the customer's data
    /// taken when the sale was assigned, the owning movement and user, and the tax totals.
    /// </summary>
    public class Venda
    {
        /// <summary>
        /// Backing fields. Each one is read and written only through the pass-through property of
        /// the same meaning declared below.
        /// </summary>
        private int _id;
        private DateTime _datavenda;
        private string _horavenda;
        private decimal _valorbruto;
        private decimal _valordesconto;
        private decimal _valoracrescimo;
        private decimal _valorliquido;
        private decimal _valorprodutos;
        private decimal _valorpago;
        private string _status;
        private int _nfcenumero;
        private int _nfceserie;
        private string _nfceprotocolo;
        private string _nfceprotocoloDH;
        private string _nfcechaveacesso;
        private string _nfcexml;
        private string _nfceretorno;
        private bool _sincronizado;
        private string _emissorfiscal;
        private string _clientetipopessoa;
        private int _clienteid;
        private string _clientecnpjcpf;
        private string _clientenome;
        private string _clienteendereco;
        private string _clientenumero;
        private string _clientebairro;
        private string _clienteuf;
        private int _clientecidadeid;
        private string _clientierg;
        private string _clientecep;
        private int _movimentoid;
        private int _usuarioid;

        /// <summary>
        /// Tax base and tax value totals for ICMS, PIS and COFINS. CarregarVenda fills them, but no
        /// method in this class writes them to the database.
        /// </summary>
        private decimal _baseicms;
        private decimal _valoricms;
        private decimal _basepis;
        private decimal _valorpis;
        private decimal _basecofins;
        private decimal _valorcofins;

        /// <summary>
        /// Leaves every field at its default: 0 for numbers, null for strings, DateTime.MinValue
        /// and false. CarregarVenda and NovaVenda call it and then set properties from a row.
        /// </summary>
        public Venda()
        {

        }

        /// <summary>
        /// The properties do no checks, so negative amounts or null strings are kept as given.
        /// AlterarCliente treats a ClienteID or ClienteCidadeID of zero or less as "none".
        /// </summary>
        public int ID { get => _id; set => _id = value; }
        public DateTime DataVenda { get => _datavenda; set => _datavenda = value; }
        public string Horavenda { get => _horavenda; set => _horavenda = value; }
        public decimal ValorBruto { get => _valorbruto; set => _valorbruto = value; }
        public decimal ValorDesconto { get => _valordesconto; set => _valordesconto = value; }
        public decimal ValorAcrescimo { get => _valoracrescimo; set => _valoracrescimo = value; }
        public decimal ValorLiquido { get => _valorliquido; set => _valorliquido = value; }
        public decimal ValorProdutos { get => _valorprodutos; set => _valorprodutos = value; }
        public decimal ValorPago { get => _valorpago; set => _valorpago = value; }
        public string Status { get => _status; set => _status = value; }
        public int NFCeNumero { get => _nfcenumero; set => _nfcenumero = value; }
        public int NFCeSerie { get => _nfceserie; set => _nfceserie = value; }
        public string NFCeProtocolo { get => _nfceprotocolo; set => _nfceprotocolo = value; }
        public string NFCeProtocoloDH { get => _nfceprotocoloDH; set => _nfceprotocoloDH = value; }
        public string NFCeChaveAcesso { get => _nfcechaveacesso; set => _nfcechaveacesso = value; }
        public string NFCeXML { get => _nfcexml; set => _nfcexml = value; }
        public string NFCeRetorno { get => _nfceretorno; set => _nfceretorno = value; }

        public bool Sincronizado { get => _sincronizado; set => _sincronizado = value; }
        public string EmissorFiscal { get => _emissorfiscal; set => _emissorfiscal = value; }
        public string ClienteTipoPessoa { get => _clientetipopessoa; set => _clientetipopessoa = value; }
        public int ClienteID { get => _clienteid; set => _clienteid = value; }
        public string ClienteCNPJCPF { get => _clientecnpjcpf; set => _clientecnpjcpf = value; }
        public string ClienteNome { get => _clientenome; set => _clientenome = value; }
        public string ClienteEndereco { get => _clienteendereco; set => _clienteendereco = value; }
        public string ClienteNumero { get => _clientenumero; set => _clientenumero = value; }
        public string ClienteBairro { get => _clientebairro; set => _clientebairro = value; }
        public string ClienteUF { get => _clienteuf; set => _clienteuf = value; }
        public int ClienteCidadeID { get => _clientecidadeid; set => _clientecidadeid = value; }
        public string ClienteIERG { get => _clientierg; set => _clientierg = value; }
        public string ClienteCEP { get => _clientecep; set => _clientecep = value; }

        public int MovimentoID { get => _movimentoid; set => _movimentoid = value; }

        public int UsuarioID { get => _usuarioid; set => _usuarioid = value; }

        public decimal BaseICMS { get => _baseicms; set => _baseicms = value; }
        public decimal ValorICMS { get => _valoricms; set => _valoricms = value; }
        public decimal BasePIS { get => _basepis; set => _basepis = value; }
        public decimal ValorPIS { get => _valorpis; set => _valorpis = value; }
        public decimal BaseCOFINS { get => _basecofins; set => _basecofins = value; }
        public decimal ValorCOFINS { get => _valorcofins; set => _valorcofins = value; }

        /// <summary>
        /// Returns null when no row has this ID, so callers must check the result. When a row is
        /// found, only that first row is read.
        /// </summary>
        public static Venda CarregarVenda(int idVenda)
        {
            Venda venda = null;
            using (Conexao cn = Conexao.Inicializar(AppInfo.Local))
            {
                using (MySqlCommand cmd = cn.Connection.CreateCommand())
                {
                    cmd.CommandText = "SELECT * FROM venda WHERE (ID=?id)";
                    cmd.Parameters.AddWithValue("?id", idVenda);
                    using (MySqlDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            venda = new Venda();
                            // Convert.ToInt32, ToDecimal, ToDateTime and ToBoolean throw on a NULL
                            // (DBNull) column, so those columns must hold values. Convert.ToString
                            // turns NULL into an empty string. ToInt is used for ClienteID and
                            // ClienteCidadeID, which AlterarCliente can store as NULL.
                            venda.ID = Convert.ToInt32(dr["ID"]);
                            venda.DataVenda = Convert.ToDateTime(dr["DataVenda"]);
                            venda.Horavenda = Convert.ToString(dr["Horavenda"]);
                            venda.ValorBruto = Convert.ToDecimal(dr["ValorBruto"]);
                            venda.ValorDesconto = Convert.ToDecimal(dr["ValorDesconto"]);
                            venda.ValorLiquido = Convert.ToDecimal(dr["ValorLiquido"]);
                            venda.ValorProdutos = Convert.ToDecimal(dr["ValorProdutos"]);
                            venda.ValorPago = Convert.ToDecimal(dr["ValorPago"]);
                            venda.Status = Convert.ToString(dr["Status"]);
                            venda.NFCeNumero = dr["NFCeNumero"].ToInt();
                            venda.NFCeChaveAcesso = Convert.ToString(dr["NFCeChaveAcesso"]);
                            venda.NFCeRetorno = Convert.ToString(dr["NFCeRetorno"]);
                            venda.Sincronizado = Convert.ToBoolean(dr["Sincronizado"]);
                            venda.EmissorFiscal = Convert.ToString(dr["EmissorFiscal"]);
                            venda.ClienteTipoPessoa = Convert.ToString(dr["ClienteTipoPessoa"]);
                            venda.ClienteID = dr["ClienteID"].ToInt();
                            venda.ClienteCNPJCPF = Convert.ToString(dr["ClienteCNPJCPF"]);
                            venda.ClienteIERG = Convert.ToString(dr["ClienteIERG"]);
                            venda.ClienteNome = Convert.ToString(dr["ClienteNome"]);
                            venda.ClienteEndereco = Convert.ToString(dr["ClienteEndereco"]);
                            venda.ClienteNumero = Convert.ToString(dr["ClienteNumero"]);
                            venda.ClienteBairro = Convert.ToString(dr["ClienteBairro"]);
                            venda.ClienteUF = Convert.ToString(dr["ClienteUF"]);
                            venda.ClienteCEP = Convert.ToString(dr["ClienteCEP"]);
                            venda.ClienteCidadeID = dr["ClienteCidadeID"].ToInt();
                            venda.MovimentoID = Convert.ToInt32(dr["MovimentoID"]);
                            venda.UsuarioID = dr["UsuarioID"].ToInt();
                            venda.BaseICMS = Convert.ToDecimal(dr["BaseICMS"]);
                            venda.ValorICMS = Convert.ToDecimal(dr["ValorICMS"]);
                            venda.BasePIS = Convert.ToDecimal(dr["BasePIS"]);
                            venda.ValorPIS = Convert.ToDecimal(dr["ValorPIS"]);
                            venda.BaseCOFINS = Convert.ToDecimal(dr["BaseCOFINS"]);
                            venda.ValorCOFINS = Convert.ToDecimal(dr["ValorCOFINS"]);
                        }
                    }
                }
            }
            return venda;
        }

        /// <summary>
        /// Copies the customer's data into this object first and then writes it to the row with
        /// this ID. If the UPDATE throws, the object has already been changed. A null cliente fails
        /// on the first property access.
        /// </summary>
        public void AlterarCliente(Cliente cliente)
        {
            ClienteID = cliente.ID;
            // Falls back to the legal name when the trade name is null or empty. For example,
            // NomeFantasia "" and RazaoSocial "ABC Ltda" give ClienteNome "ABC Ltda".
            ClienteNome = string.IsNullOrEmpty(cliente.NomeFantasia) ? cliente.RazaoSocial : cliente.NomeFantasia;
            ClienteCNPJCPF = cliente.CNPJ_CPF;
            ClienteEndereco = cliente.Logradouro;
            ClienteNumero = cliente.Numero;
            ClienteBairro = cliente.Bairro;
            ClienteCidadeID = cliente.CidadeID;
            ClienteUF = cliente.UF;
            ClienteIERG = cliente.IE_RG;
            ClienteCEP = cliente.CEP;
            ClienteTipoPessoa = cliente.TipoPessoa;
            using (Conexao cn = Conexao.Inicializar(AppInfo.Local))
            {
                using (MySqlCommand cmd = cn.Connection.CreateCommand())
                {
                    // If no row has this ID, the UPDATE changes nothing and raises no error,
                    // because the row count returned at the end is ignored.
                    cmd.CommandText = "UPDATE venda SET ClienteID=?ClienteID, ClienteCNPJCPF=?ClienteCNPJCPF, ClienteNome=?ClienteNome, ClienteEndereco=?ClienteEndereco, ClienteNumero=?ClienteNumero, ClienteBairro= ?ClienteBairro, ClienteUF=?ClienteUF, ClienteCidadeID = ?ClienteCidadeID, ClienteTipoPessoa=?ClienteTipoPessoa, ClienteIERG=?ClienteIERG, ClienteCEP=?ClienteCEP WHERE ID=?VendaID";
                    // A ClienteID of 0 or less is written as SQL NULL, so a sale with no
                    // identified customer stores no customer key.
                    if (ClienteID > 0)
                        cmd.Parameters.AddWithValue("ClienteID", ClienteID);
                    else
                        cmd.Parameters.AddWithValue("ClienteID", DBNull.Value);
                    cmd.Parameters.AddWithValue("ClienteCNPJCPF", ClienteCNPJCPF);
                    cmd.Parameters.AddWithValue("ClienteNome", ClienteNome);
                    cmd.Parameters.AddWithValue("ClienteEndereco", ClienteEndereco);
                    cmd.Parameters.AddWithValue("ClienteNumero", ClienteNumero);
                    cmd.Parameters.AddWithValue("ClienteBairro", ClienteBairro);
                    cmd.Parameters.AddWithValue("ClienteUF", ClienteUF);
                    // Parameters are matched by name, not by position, so the order of these
                    // AddWithValue calls does not have to follow the SQL text.
                    cmd.Parameters.AddWithValue("VendaID", ID);
                    cmd.Parameters.AddWithValue("ClienteTipoPessoa", ClienteTipoPessoa);
                    cmd.Parameters.AddWithValue("ClienteIERG", ClienteIERG);
                    cmd.Parameters.AddWithValue("ClienteCEP", ClienteCEP);
                    // Applies the same rule as ClienteID: a city ID of 0 or less becomes NULL.
                    if (ClienteCidadeID > 0)
                        cmd.Parameters.AddWithValue("ClienteCidadeID", ClienteCidadeID);
                    else
                        cmd.Parameters.AddWithValue("ClienteCidadeID", DBNull.Value);
                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Refreshes only the five totals read below from the row with this ID, picking up values
        /// changed in the database since this object was filled. Every other property is left as it
        /// was. If the row does not exist, nothing changes.
        /// </summary>
        public void RecarregarValoresVenda()
        {
            using (Conexao cn = Conexao.Inicializar(AppInfo.Local))
            {
                using (MySqlCommand cmd = cn.Connection.CreateCommand())
                {
                    cmd.CommandText = "SELECT ValorBruto, ValorDesconto, ValorLiquido, ValorProdutos, ValorPago FROM venda WHERE (ID=?ID)";
                    MySqlParameter pVenda = cmd.Parameters.AddWithValue("ID", ID);
                    using (MySqlDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            ValorBruto = Convert.ToDecimal(dr["ValorBruto"]);
                            ValorDesconto = Convert.ToDecimal(dr["ValorDesconto"]);
                            ValorLiquido = Convert.ToDecimal(dr["ValorLiquido"]);
                            ValorProdutos = Convert.ToDecimal(dr["ValorProdutos"]);
                            ValorPago = Convert.ToDecimal(dr["ValorPago"]);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Creates an open sale for the given user and movement and returns it. Only ID, DataVenda,
        /// Horavenda, Status, MovimentoID and UsuarioID are filled. The NFCeSerie value written
        /// afterwards is not copied into the returned object.
        /// </summary>
        public static Venda NovaVenda(int UsuarioID, int MovimentoID)
        {
            Venda venda = null;
            using (Conexao cn = Conexao.Inicializar(AppInfo.Local))
            {
                int r = 0;
                using (MySqlCommand cmd = cn.Connection.CreateCommand())
                {
                    cmd.CommandText = "INSERT INTO venda(DataVenda, Horavenda, Status, MovimentoID, UsuarioID) VALUES (?DataVenda, ?Horavenda, ?Status, ?MovimentoID, ?UsuarioID)";
                    // The date is stored without a time part; the time goes separately into
                    // Horavenda as text.
                    MySqlParameter pData = cmd.Parameters.AddWithValue("DataVenda", DateTime.Today);
                    // ToShortTimeString follows the current culture's short time pattern. Under
                    // pt-BR, 2:05 PM becomes "14:05", so the stored text depends on the machine's
                    // culture.
                    MySqlParameter pHora = cmd.Parameters.AddWithValue("Horavenda", DateTime.Now.ToShortTimeString());
                    // New sales start with status "ABERTO".
                    MySqlParameter pStatus = cmd.Parameters.AddWithValue("Status", "ABERTO");
                    MySqlParameter pMovimento = cmd.Parameters.AddWithValue("MovimentoID", MovimentoID);
                    MySqlParameter pUsuario = cmd.Parameters.AddWithValue("UsuarioID", UsuarioID);
                    // The read-back runs only when the INSERT reports at least one affected row.
                    if (cmd.ExecuteNonQuery() > 0)
                    {
                        // LAST_INSERT_ID() is tracked per connection, so this query must run on
                        // the same connection as the INSERT and before any other insert on it. The
                        // command is reused; the parameters bound for the INSERT stay attached but
                        // this SQL has no placeholders.
                        cmd.CommandText = "SELECT * FROM venda WHERE ID=LAST_INSERT_ID()";
                        // This reader is closed explicitly at the end of the block. A MySQL
                        // connection allows only one open reader, so it must be closed before the
                        // Dapper Execute below runs on the same connection.
                        MySqlDataReader dr = cmd.ExecuteReader();
                        if (dr.Read())
                        {
                            venda = new Venda();
                            venda.ID = Convert.ToInt32(dr["ID"]);
                            venda.DataVenda = Convert.ToDateTime(dr["DataVenda"]);
                            venda.Horavenda = Convert.ToString(dr["Horavenda"]);
                            venda.Status = Convert.ToString(dr["Status"]);
                            venda.MovimentoID = Convert.ToInt32(dr["MovimentoID"]);
                            venda.UsuarioID = Convert.ToInt32(dr["UsuarioID"]);
                        }
                        dr.Close();
                    }
                }
                // Dapper binds the anonymous object's caixa and id to ?caixa and ?id.
                string sql = "UPDATE venda SET NFCeSerie=?caixa WHERE ID=?id";
                // Builds the value from the terminal ID padded to 2 digits, a dash, and the sale
                // ID padded to 6 digits. Terminal 3 and sale 125 give "03-000125". PadLeft never
                // truncates, so a sale ID of 1234567 keeps all seven digits.
                r = cn.Connection.Execute(sql, new { caixa = AppInfo.Terminal.ID.ToString().PadLeft(2, '0') + "-" + venda.ID.ToString().PadLeft(6, '0'), id = venda.ID });
            }
            return venda;
        }

        /// <summary>
        /// Returns one VendaPag for each vendapag row whose VendaID equals this ID, in whatever
        /// order the server returns them, because there is no ORDER BY. When there are no payments,
        /// the list is empty rather than null.
        /// </summary>
        public List<VendaPag> CarregarListaPagamentos()
        {
            List<VendaPag> lista = new List<VendaPag>();
            using (Conexao cn = Conexao.Inicializar(AppInfo.Local))
            {
                using (MySqlCommand cmd = cn.Connection.CreateCommand())
                {
                    cmd.CommandText = "SELECT * FROM vendapag WHERE VendaID=?VendaID";
                    MySqlParameter pVenda = cmd.Parameters.AddWithValue("VendaID", ID);
                    using (MySqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // Calling ToString() on a NULL column gives an empty string, so the
                            // text fields never come back null. Convert.ToDateTime and
                            // Convert.ToDecimal throw if DataVencimento or either amount is NULL.
                            VendaPag pagamento = new VendaPag
                            {
                                ID = dr["ID"].ToInt(),
                                TituloID = dr["TituloID"].ToInt(),
                                TituloTipo = dr["TituloTipo"].ToString(),
                                TituloDescricao = dr["TituloDescricao"].ToString(),
                                Sequencia = dr["Sequencia"].ToInt(),
                                DataVencimento = Convert.ToDateTime(dr["DataVencimento"]),
                                ValorInformado = Convert.ToDecimal(dr["ValorInformado"]),
                                ValorPago = Convert.ToDecimal(dr["ValorPago"]),
                                GerenciadorTEF = dr["GerenciadorTEF"].ToString(),
                                Rede = dr["Rede"].ToString(),
                                Administradora = dr["Administradora"].ToString(),
                                TipoOperacao = dr["TipoOperacao"].ToString(),
                                CodigoAutorizacao = dr["CodigoAutorizacao"].ToString(),
                                NSU = dr["NSU"].ToString()
                            };
                            lista.Add(pagamento);
                        }
                    }
                }
            }
            return lista;
        }

        /// <summary>
        /// Returns every vendaitem row for this sale, including items with Cancelado set, since the
        /// query does not filter on it. The SQL has no ORDER BY, so items are not guaranteed to
        /// come back in Sequencia order. Callers that need active items or a stable order must
        /// filter or sort the list themselves.
        /// </summary>
        public List<VendaItem> CarregarListaItens()
        {
            List<VendaItem> lista = new List<VendaItem>();
            using (Conexao cn = Conexao.Inicializar(AppInfo.Local))
            {
                using (MySqlCommand cmd = cn.Connection.CreateCommand())
                {
                    // An explicit column list is used here instead of SELECT *, so every column
                    // read below must appear in it. Adding a property read without adding its
                    // column would throw when the reader looks it up by name.
                    cmd.CommandText = "SELECT ID, Codigo, ProdutoID, Sequencia, Descricao, Quantidade, ValorUnitario, ValorBruto, ValorDesconto, DescontoVenda, AcrescimoVenda, ValorLiquido, Unidade, Cancelado, BaseICMS, AliquotaICMS, ValorICMS, BasePIS, AliquotaPIS, ValorPIS, BaseCOFINS, AliquotaCOFINS, ValorCOFINS, CST, CFOP, TribImportado, TribFederal, TribEstadual, TribMunicipal, TotalTributos, VendaID, NCM, CEST FROM vendaitem WHERE VendaID=?VendaID";
                    MySqlParameter pVenda = cmd.Parameters.AddWithValue("VendaID", ID);
                    // This reader is not in its own using block. The connection it depends on is
                    // disposed when the enclosing using ends.
                    MySqlDataReader dr = cmd.ExecuteReader();
                    while (dr.Read())
                    {
                        VendaItem item = new VendaItem();
                        item.ID = Convert.ToInt32(dr["ID"]);
                        item.Codigo = Convert.ToString(dr["Codigo"]);
                        item.ProdutoID = Convert.ToInt32(dr["ProdutoID"]);
                        item.Sequencia = Convert.ToInt32(dr["Sequencia"]);
                        item.Descricao = Convert.ToString(dr["Descricao"]);
                        item.Quantidade = Convert.ToDecimal(dr["Quantidade"]);
                        item.ValorUnitario = Convert.ToDecimal(dr["ValorUnitario"]);
                        item.ValorBruto = Convert.ToDecimal(dr["ValorBruto"]);
                        item.ValorDesconto = Convert.ToDecimal(dr["ValorDesconto"]);
                        item.DescontoVenda = Convert.ToDecimal(dr["DescontoVenda"]);
                        item.AcrescimoVenda = Convert.ToDecimal(dr["AcrescimoVenda"]);
                        item.ValorLiquido = Convert.ToDecimal(dr["ValorLiquido"]);
                        item.Unidade = Convert.ToString(dr["Unidade"]);
                        // Convert.ToBoolean maps a numeric flag column to true for any nonzero
                        // value and false for 0. A NULL value would throw.
                        item.Cancelado = Convert.ToBoolean(dr["Cancelado"]);
                        item.BaseICMS = Convert.ToDecimal(dr["BaseICMS"]);
                        item.AliquotaICMS = Convert.ToDecimal(dr["AliquotaICMS"]);
                        item.ValorICMS = Convert.ToDecimal(dr["ValorICMS"]);
                        item.BasePIS = Convert.ToDecimal(dr["BasePIS"]);
                        item.AliquotaPIS = Convert.ToDecimal(dr["AliquotaPIS"]);
                        item.ValorPIS = Convert.ToDecimal(dr["ValorPIS"]);
                        item.BaseCOFINS = Convert.ToDecimal(dr["BaseCOFINS"]);
                        item.AliquotaCOFINS = Convert.ToDecimal(dr["AliquotaCOFINS"]);
                        item.ValorCOFINS = Convert.ToDecimal(dr["ValorCOFINS"]);
                        item.CST = Convert.ToString(dr["CST"]);
                        item.CFOP = Convert.ToString(dr["CFOP"]);
                        // These are the per-item tax burden amounts, split into imported, federal,
                        // state and municipal parts plus their total. They are copied exactly as
                        // stored, with no check that the parts add up to TotalTributos.
                        item.TribImportado = Convert.ToDecimal(dr["TribImportado"]);
                        item.TribFederal = Convert.ToDecimal(dr["TribFederal"]);
                        item.TribEstadual = Convert.ToDecimal(dr["TribEstadual"]);
                        item.TribMunicipal = Convert.ToDecimal(dr["TribMunicipal"]);
                        item.TotalTributos = Convert.ToDecimal(dr["TotalTributos"]);
                        item.VendaID = Convert.ToInt32(dr["VendaID"]);
                        // NCM and CEST are read as strings, so leading zeros are kept, and a NULL
                        // value becomes an empty string.
                        item.NCM = Convert.ToString(dr["NCM"]);
                        item.CEST = Convert.ToString(dr["CEST"]);
                        lista.Add(item);
                    }
                }
            }
            return lista;
        }


    }
}
