/*
 * Looks up the TributoTipoMovimentacao row that links a tax to a movement type, through
 * Conexao.Inicializar(AppInfo.Local). RetornarTributoTipoMov builds the WHERE clause according to
 * which arguments are present and maps the first returned row through
 * ReaderTributoTipoMovimentacao.
 */
using MySql.Data.MySqlClient;
using System;

namespace PDV.Modelos;

public class TributoTipoMovimentacao {
    #region Properties

    public virtual int ID { get; set; }
    public virtual int TributoId { get; set; }
    public virtual int TipoMovimentacaoId { get; set; }

    #endregion Properties

    #region Methods
    private static TributoTipoMovimentacao ReaderTributoTipoMovimentacao(MySqlDataReader reader) {
        TributoTipoMovimentacao tributoTipoMovimentacao;

        tributoTipoMovimentacao = new TributoTipoMovimentacao {
            ID = Convert.ToInt32(reader[nameof(TributoTipoMovimentacao.ID)]),
            TributoId = Convert.ToInt32(reader[nameof(TributoTipoMovimentacao.TributoId)]),
            TipoMovimentacaoId = Convert.ToInt32(reader[nameof(TributoTipoMovimentacao.TipoMovimentacaoId)])
        };

        return tributoTipoMovimentacao;
    }

    /// <summary>
    /// With a movement type, the match is on both ids. With null, it matches on the tax id alone
    /// and returns whichever matching row the database yields first, since there is no ORDER BY.
    /// Returns null when nothing matches.
    /// </summary>
    public static TributoTipoMovimentacao RetornarTributoTipoMov(Tributo tributo, TipoMovimentacao tipoMovimentacao) {
        TributoTipoMovimentacao tributoTipoMovimentacao = null;

        using (var conexao = Conexao.Inicializar(AppInfo.Local)) {
            using (var cmd = conexao.Connection.CreateCommand()) {
                cmd.CommandText = "SELECT TributoTipoMovimentacao.* ";
                cmd.CommandText += "FROM TributoTipoMovimentacao ";

                if (tipoMovimentacao != null) {
                    cmd.CommandText += "WHERE TributoTipoMovimentacao.TributoId = @TributoId AND TributoTipoMovimentacao.TipoMovimentacaoId = @TipoMovimentacaoId;";
                }
                else {
                    cmd.CommandText += "WHERE TributoTipoMovimentacao.TributoId = @TributoId";
                }

                cmd.Parameters.AddWithValue("@TributoId", tributo?.ID);
                // Both parameters are added in either case. The null-conditional accesses keep a
                // null argument from throwing here.
                var prmTipoMovimentacaoID = cmd.Parameters.AddWithValue("@TipoMovimentacaoId", tipoMovimentacao?.Id);

                using (var reader = cmd.ExecuteReader()) {
                    if (reader.Read()) {
                        tributoTipoMovimentacao = ReaderTributoTipoMovimentacao(reader);
                    }
                }
            }
        }

        return tributoTipoMovimentacao;
    }
    #endregion Methods
}
