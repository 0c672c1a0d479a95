/*
 * Maps rows of the classificacao_tributaria table to objects. One shared select list feeds both
 * loaders; each opens a connection, runs the query and hands every row to CarregarObjeto, which
 * copies the column values into a new instance. CarregarClassificacoes returns every matching row
 * as a list, optionally narrowed by a condition, while CarregarPorCodigo looks up a single code
 * through a bound parameter. Flag columns pass through Extensoes.ToBool, the two reduction
 * percentages through Extensoes.ToDecimal, and text columns through Convert.ToString.
 */
using MySql.Data.MySqlClient;
using PDV;
using System;
using System.Collections.Generic;
namespace PDV.Modelos;

public class ClassificacaoTributaria {

	/// <summary>
	/// Both loaders append a WHERE clause to this text, so it ends at the table name with no
	/// trailing clause. Any column that CarregarObjeto reads by name must stay in this list.
	/// </summary>
	private const string SelectAllFrom_ =
		@"SELECT
                                                   codigo_classificacao_tributaria, descricao_codigo_classificacao_tributaria, codigo_situacao_tributaria,
                                                   descricao_situacao_tributaria, exige_tributacao, reducao_bc_cst, reducao_aliquota,
                                                   transferencia_credito, diferimento, monofasica, credito_presumido_ibs_zfm, ajuste_competencia,
                                                   percentual_reducao_ibs, percentual_reducao_cbs, tributacao_regular, credito_presumido,
                                                   estorno_credito, tributacao_monofasica_normal, tributacao_monofasica_sujeita_retencao,
                                                   tributacao_monofasica_retida_anteriormente, tributacao_monofasica_combustivel_diferimento,
                                                   tipo_aliquota, nfe, nfce, cte, cte_os, bpe, nf3e, nfcom, nfse, bpe_tm, bpe_ta, nfag,
                                                   nfs_via, nfabi, nfgas, dere, numero_anexo, url_legislacao
                                                  FROM classificacao_tributaria";

	public ClassificacaoTributaria() { }

	public virtual string CodigoClassificacaoTributaria { get; set; }
	public virtual string DescricaoCodigoClassificacaoTributaria { get; set; }
	public virtual string CodigoSituacaoTributaria { get; set; }
	public virtual string DescricaoSituacaoTributaria { get; set; }
	public virtual bool ExigeTributacao { get; set; }
	public virtual bool ReducaoBcCst { get; set; }
	public virtual bool ReducaoAliquota { get; set; }
	public virtual bool TransferenciaCredito { get; set; }
	public virtual bool Diferimento { get; set; }
	public virtual bool Monofasica { get; set; }
	public virtual bool CreditoPresumidoIbsZfm { get; set; }
	public virtual bool AjusteCompetencia { get; set; }
	/// <summary>
	/// PercentualReducaoIbs and PercentualReducaoCbs are the only decimal fields, and both are
	/// filled through Extensoes.ToDecimal rather than Extensoes.ToBool.
	/// </summary>
	public virtual decimal PercentualReducaoIbs { get; set; }
	public virtual decimal PercentualReducaoCbs { get; set; }
	public virtual bool TributacaoRegular { get; set; }
	public virtual bool CreditoPresumido { get; set; }
	public virtual bool EstornoCredito { get; set; }
	public virtual bool TributacaoMonofasicaNormal { get; set; }
	public virtual bool TributacaoMonofasicaSujeitaRetencao { get; set; }
	public virtual bool TributacaoMonofasicaRetidaAnteriormente { get; set; }
	public virtual bool TributacaoMonofasicaCombustivelDiferimento { get; set; }
	public virtual string TipoAliquota { get; set; }
	public virtual bool NFe { get; set; }
	public virtual bool NFCe { get; set; }
	public virtual bool CTe { get; set; }
	public virtual bool CTeOS { get; set; }
	public virtual bool BPe { get; set; }
	public virtual bool NF3e { get; set; }
	public virtual bool NFCom { get; set; }
	public virtual bool NFSe { get; set; }
	public virtual bool BPeTM { get; set; }
	public virtual bool BPeTA { get; set; }
	public virtual bool NFAg { get; set; }
	public virtual bool NFSVia { get; set; }
	public virtual bool NFAbi { get; set; }
	public virtual bool NFGas { get; set; }
	public virtual bool DERE { get; set; }
	public virtual string NumeroAnexo { get; set; }
	public virtual string UrlLegislacao { get; set; }

	/// <summary>
	/// Copies the reader's current row into a new instance and looks each column up by name, so the
	/// order of columns in the select list does not matter. The caller must already have advanced
	/// the reader with Read, because this method does not move it. The null-forgiving operator on
	/// the Convert.ToString calls only silences compiler nullability warnings.
	/// </summary>
	private static ClassificacaoTributaria CarregarObjeto(MySqlDataReader dr) {
		return new ClassificacaoTributaria {
			CodigoClassificacaoTributaria = Convert.ToString(dr["codigo_classificacao_tributaria"])!,
			DescricaoCodigoClassificacaoTributaria = Convert.ToString(dr["descricao_codigo_classificacao_tributaria"])!,
			CodigoSituacaoTributaria = Convert.ToString(dr["codigo_situacao_tributaria"])!,
			DescricaoSituacaoTributaria = Convert.ToString(dr["descricao_situacao_tributaria"])!,
			ExigeTributacao = Extensoes.ToBool(dr["exige_tributacao"]),
			ReducaoBcCst = Extensoes.ToBool(dr["reducao_bc_cst"]),
			ReducaoAliquota = Extensoes.ToBool(dr["reducao_aliquota"]),
			TransferenciaCredito = Extensoes.ToBool(dr["transferencia_credito"]),
			Diferimento = Extensoes.ToBool(dr["diferimento"]),
			Monofasica = Extensoes.ToBool(dr["monofasica"]),
			CreditoPresumidoIbsZfm = Extensoes.ToBool(dr["credito_presumido_ibs_zfm"]),
			AjusteCompetencia = Extensoes.ToBool(dr["ajuste_competencia"]),
			PercentualReducaoIbs = Extensoes.ToDecimal(dr["percentual_reducao_ibs"]),
			PercentualReducaoCbs = Extensoes.ToDecimal(dr["percentual_reducao_cbs"]),
			TributacaoRegular = Extensoes.ToBool(dr["tributacao_regular"]),
			CreditoPresumido = Extensoes.ToBool(dr["credito_presumido"]),
			EstornoCredito = Extensoes.ToBool(dr["estorno_credito"]),
			TributacaoMonofasicaNormal = Extensoes.ToBool(dr["tributacao_monofasica_normal"]),
			TributacaoMonofasicaSujeitaRetencao = Extensoes.ToBool(dr["tributacao_monofasica_sujeita_retencao"]),
			TributacaoMonofasicaRetidaAnteriormente = Extensoes.ToBool(dr["tributacao_monofasica_retida_anteriormente"]),
			TributacaoMonofasicaCombustivelDiferimento = Extensoes.ToBool(dr["tributacao_monofasica_combustivel_diferimento"]),
			TipoAliquota = Convert.ToString(dr["tipo_aliquota"])!,
			NFe = Extensoes.ToBool(dr["nfe"]),
			NFCe = Extensoes.ToBool(dr["nfce"]),
			CTe = Extensoes.ToBool(dr["cte"]),
			CTeOS = Extensoes.ToBool(dr["cte_os"]),
			BPe = Extensoes.ToBool(dr["bpe"]),
			NF3e = Extensoes.ToBool(dr["nf3e"]),
			NFCom = Extensoes.ToBool(dr["nfcom"]),
			NFSe = Extensoes.ToBool(dr["nfse"]),
			BPeTM = Extensoes.ToBool(dr["bpe_tm"]),
			BPeTA = Extensoes.ToBool(dr["bpe_ta"]),
			NFAg = Extensoes.ToBool(dr["nfag"]),
			NFSVia = Extensoes.ToBool(dr["nfs_via"]),
			NFAbi = Extensoes.ToBool(dr["nfabi"]),
			NFGas = Extensoes.ToBool(dr["nfgas"]),
			DERE = Extensoes.ToBool(dr["dere"]),
			NumeroAnexo = Convert.ToString(dr["numero_anexo"])!,
			UrlLegislacao = Convert.ToString(dr["url_legislacao"])!
		};
	}

	/// <summary>
	/// Returns all rows, or only those that meet filtro, in the order the database yields them.
	/// With no matching rows the list is empty, not null. The nested using blocks dispose the
	/// connection, command and reader even if a read throws.
	/// </summary>
	public static List<ClassificacaoTributaria> CarregarClassificacoes(string filtro = "") {
		List<ClassificacaoTributaria> lista = new List<ClassificacaoTributaria>();
		using (Conexao conn = Conexao.Inicializar(AppInfo.Local)) {
			using (MySqlCommand cmd = conn.Connection.CreateCommand()) {
				cmd.CommandText = SelectAllFrom_;
				// filtro is appended verbatim as a SQL condition, so it must be a complete
				// expression over the table's columns. For example, filtro "nfce = 1" makes the
				// query end in "FROM classificacao_tributaria  WHERE nfce = 1". A null or empty
				// filtro leaves out the WHERE clause entirely.
				if (!string.IsNullOrEmpty(filtro)) {
					cmd.CommandText += "  WHERE " + filtro;
				}
				using (MySqlDataReader dr = cmd.ExecuteReader()) {
					// Each row becomes its own instance, because Read positions the reader before
					// CarregarObjeto copies the row.
					while (dr.Read()) {
						lista.Add(CarregarObjeto(dr));
					}
				}
			}
		}
		return lista;
	}

	public static ClassificacaoTributaria CarregarPorCodigo(string codigo) {
		ClassificacaoTributaria cTrib = null;
		using (var conn = Conexao.Inicializar(AppInfo.Local)) {
			using (var cmd = conn.Connection.CreateCommand()) {
				cmd.CommandText = SelectAllFrom_;
				cmd.CommandText += @"  WHERE 
                                             codigo_classificacao_tributaria = @codigo_ctrib";
				MySqlParameter parCodigoCTrib = cmd.Parameters.AddWithValue("@codigo_ctrib", codigo);

				using (var dr = cmd.ExecuteReader()) {
					// Loops over every result. If several rows share the code, each one overwrites
					// cTrib and the last row read is returned.
					while (dr.Read()) {
						cTrib = CarregarObjeto(dr);
					}
				}
			}
		}

		return cTrib;
	}
}
