/*
 * Reads a tax row from the Tributo table by ID and maps its columns, which are named after the
 * properties, onto a Tributo object. LocalizarPorID opens a connection, runs a parameterized query
 * and hands the first row to ReaderTributo.
 */
using MySql.Data.MySqlClient;
using System;

namespace PDV.Modelos;

public class Tributo {
    #region Properties

    public virtual int ID { get; set; }
    public virtual string Descricao { get; set; }
    public virtual string CST { get; set; }
    public virtual string CSOSN { get; set; }
    public virtual string CFOP { get; set; }
    public virtual decimal Aliquota { get; set; }
    public virtual string AliquotaECF { get; set; }
    public virtual bool SubstituicaoTributaria { get; set; }
    public virtual decimal ReducaoBC { get; set; }
    public virtual string Uuid { get; set; }

    #endregion Properties

    #region Methods

    /// <summary>
    /// Convert.ToInt32 and Convert.ToDecimal throw on a NULL column, so ID, Aliquota and ReducaoBC
    /// must not be NULL. NULL text columns become empty strings.
    /// </summary>
    private static Tributo ReaderTributo(MySqlDataReader reader) {
        Tributo tributo;

        tributo = new Tributo {
            ID = Convert.ToInt32(reader[nameof(Tributo.ID)]),
            Descricao = Convert.ToString(reader[nameof(Tributo.Descricao)]),
            CST = Convert.ToString(reader[nameof(Tributo.CST)]),
            CSOSN = Convert.ToString(reader[nameof(Tributo.CSOSN)]),
            CFOP = Convert.ToString(reader[nameof(Tributo.CFOP)]),
            Aliquota = Convert.ToDecimal(reader[nameof(Tributo.Aliquota)]),
            AliquotaECF = Convert.ToString(reader[nameof(Tributo.AliquotaECF)]),
            SubstituicaoTributaria = Convert.ToBoolean(reader[nameof(Tributo.SubstituicaoTributaria)]),
            ReducaoBC = Convert.ToDecimal(reader[nameof(Tributo.ReducaoBC)]),
            Uuid = Convert.ToString(reader[nameof(Tributo.Uuid)])
        };

        return tributo;
    }

    /// <summary>
    /// Returns null when no Tributo has the given ID. The using blocks dispose the connection,
    /// command and reader even if a conversion throws.
    /// </summary>
    public static Tributo LocalizarPorID(int tributoId) {
        Tributo tributo = null;

        using (var conexao = Conexao.Inicializar(AppInfo.Local)) {
            using (var cmd = conexao.Connection.CreateCommand()) {
                cmd.CommandText = "SELECT Tributo.* ";
                cmd.CommandText += "FROM Tributo WHERE Tributo.ID = @ID;";
                cmd.Parameters.AddWithValue("@ID", tributoId);

                using (var reader = cmd.ExecuteReader()) {
                    if (reader.Read()) {
                        tributo = ReaderTributo(reader);
                    }
                }
            }
        }

        return tributo;
    }

    #endregion Methods
}
