/*
 * Loads a movement type row from the TipoMovimentacao table through
 * Conexao.Inicializar(AppInfo.Local) and maps it to an object holding an Id and a description.
 */
using MySql.Data.MySqlClient;
using System;

namespace PDV.Modelos;

public class TipoMovimentacao {
    #region Properties
    public virtual int Id { get; set; }

    public virtual string Descricao { get; set; }
    #endregion Properties

    #region Methods
    /// <summary>
    /// Maps the current reader row using column names equal to the property names. A NULL Id makes
    /// Convert.ToInt32 throw, while a NULL Descricao becomes an empty string.
    /// </summary>
    public static TipoMovimentacao ReaderTipoMovimentacao(MySqlDataReader reader) {
        TipoMovimentacao tipoMovimentacao;

        tipoMovimentacao = new TipoMovimentacao {
            Id = Convert.ToInt32(reader[nameof(TipoMovimentacao.Id)]),
            Descricao = Convert.ToString(reader[nameof(TipoMovimentacao.Descricao)])
        };

        return tipoMovimentacao;
    }

    /// <summary>
    /// Returns the first row with the given Id, or null when none matches.
    /// </summary>
    public static TipoMovimentacao LocalizarPorId(int id) {
        var sql = "SELECT TipoMovimentacao.*";
        TipoMovimentacao tipoMovimentacao = null;

        using (var conexao = Conexao.Inicializar(AppInfo.Local)) {
            using (var cmd = conexao.Connection.CreateCommand()) {
                cmd.CommandText = sql;
                cmd.CommandText += " FROM TipoMovimentacao WHERE TipoMovimentacao.Id = @Id;";
                var prmId = cmd.Parameters.AddWithValue(nameof(TipoMovimentacao.Id), id);
                using (var reader = cmd.ExecuteReader()) {
                    if (reader.Read()) {
                        tipoMovimentacao = ReaderTipoMovimentacao(reader);
                    }
                }
            }
        }

        return tipoMovimentacao;
    }
    #endregion Methods
}
