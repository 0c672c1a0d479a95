/*
 * Plain data holders for a promotion and its per-product items, with fields named like the
 * promocao columns the product query checks.
 */
using MySql.Data.MySqlClient;
using System;

namespace PDV.Modelos
{
    public class Promocao
    {
	    public int Id { get; set; }
	    public string Descricao { get; set; }
	    public DateTime DataInicial { get; set; }
	    public DateTime DataFinal { get; set; }
	    public bool Inativo { get; set; }
	    public decimal PercentualDesconto { get; set; }
    }

    public class PromocaoItem
    {
	    public int Id { get; set; }
	    public int PromocaoId { get; set; }
	    public int ProdutoId { get; set; }
	    public decimal ValorVenda { get; set; }
	    public bool Inativo { get; set; }
    }
}
