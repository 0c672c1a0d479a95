/*
 * Loads payment plans from the local database and splits a sale's net value into dated VendaPag
 * installments. Payments passed in are kept first. An entry payment takes the place of one
 * installment. Any rounding shortfall is added to the last entry, and all entries are then
 * numbered.
 */
using MySql.Data.MySqlClient;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PDV.Modelos
{
    public class PlanoPagamento
    {
        public PlanoPagamento() { }

        public int ID { get; set; }
        public string Descricao { get; set; }
        public int QtdeParcelas { get; set; }
        public int IntervaloDias { get; set; }
        public int TituloEntradaID { get; set; }
        public int TituloRestanteID { get; set; }
        public bool ExigirValorEntrada { get; set; }

        /// <summary>
        /// A NULL TituloEntradaID or TituloRestanteID becomes 0.
        /// </summary>
        private static PlanoPagamento ConvertDataReaderToPlanoPagamento(MySqlDataReader dataReader)
        {
            PlanoPagamento Resultado = new PlanoPagamento()
            {
                ID = Convert.ToInt32(dataReader["ID"]),
                Descricao = Convert.ToString(dataReader["Descricao"]),
                ExigirValorEntrada = Convert.ToBoolean(dataReader["ExigirValorEntrada"]),
                IntervaloDias = Convert.ToInt32(dataReader["IntervaloDias"]),
                QtdeParcelas = Convert.ToInt32(dataReader["QtdeParcelas"]),
                TituloEntradaID = dataReader["TituloEntradaID"] == DBNull.Value ? 0 : Convert.ToInt32(dataReader["TituloEntradaID"]),
                TituloRestanteID = dataReader["TituloRestanteID"] == DBNull.Value ? 0 : Convert.ToInt32(dataReader["TituloRestanteID"])
            };

            return Resultado;
        }
        /// <summary>
        /// When valorEntrada is positive, only plans with ExigirValorEntrada set are returned.
        /// </summary>
        public static List<PlanoPagamento> CarregarListaPlanoPag(decimal valorEntrada = 0)
        {
            List<PlanoPagamento> Resultado = new List<PlanoPagamento>();

            using (Conexao conn = Conexao.Inicializar(AppInfo.Local))
                using (MySqlCommand cmd = conn.Connection.CreateCommand())
                {
                    cmd.CommandText = @"SELECT ID
	, Descricao
	, QtdeParcelas
	, IntervaloDias
	, TituloEntradaID
	, TituloRestanteID
	, ExigirValorEntrada
FROM planopagamento";

                    if (valorEntrada > 0)
                        cmd.CommandText += @"	
WHERE ExigirValorEntrada = 1";

                    using (MySqlDataReader dataReader = cmd.ExecuteReader())
                        while (dataReader.Read())
                            Resultado.Add(ConvertDataReaderToPlanoPagamento(dataReader));
                }
            return Resultado;
        }
        /// <summary>
        /// Payments already given are kept first in the result and tagged with this plan's name.
        /// </summary>
        public List<VendaPag> GerarParcelamento(decimal valorLiquido, List<VendaPag> listaPagamentos = null, decimal valorEntrada = 0)
        {
            List<VendaPag> Resultado = new List<VendaPag>();

            if (listaPagamentos != null)
            {
                foreach (VendaPag vpg in listaPagamentos)
                    vpg.PlanoPagamentoNome = this.Descricao;

                Resultado.AddRange(listaPagamentos);
            }

            // When a list is passed, the valorEntrada argument is ignored and replaced by the sum
            // of the non-cheque payments.
            if (listaPagamentos != null)
                valorEntrada = listaPagamentos.Where(tpg => tpg.TituloTipo != "Cheque").Sum(tpg => tpg.ValorPago);

            decimal ValorRestante = valorLiquido - valorEntrada;
            // An entry already paid uses up one of the plan's installments. For example, a
            // 3-installment plan with an entry leaves 2 installments.
            int QtdeParcelas = valorEntrada > 0 ? this.QtdeParcelas - 1 : this.QtdeParcelas;

            decimal ValorParcela = QtdeParcelas > 0 ? Util.Valor(ValorRestante / QtdeParcelas, 2, true) : 0;

            // If the plan requires an entry and none was paid, the first installment becomes the
            // entry, due today. It is still counted in the plan's total.
            if (this.ExigirValorEntrada)
            {
                if (valorEntrada == 0)
                {
                    VendaPag vpg = new VendaPag();
                    vpg.ValorInformado = ValorParcela;
                    vpg.ValorPago = ValorParcela;
                    vpg.PlanoPagamentoNome = this.Descricao;
                    vpg.DataVencimento = System.DateTime.Today;
                    Resultado.Add(vpg);

                    QtdeParcelas -= 1;
                }
            }

            // Installment i falls due IntervaloDias × i days from today.
            for (int i = 1; i <= QtdeParcelas; i++)
            {
                VendaPag vpg = new VendaPag();
                vpg.ValorInformado = ValorParcela;
                vpg.ValorPago = ValorParcela;
                vpg.PlanoPagamentoNome = this.Descricao;
                vpg.DataVencimento = System.DateTime.Today.AddDays(this.IntervaloDias * i);
                Resultado.Add(vpg);
            }

            // Only the generated entries are compared with ValorRestante, because the given
            // payments are skipped. For example, 100 over 3 installments at 33.33 each gives a
            // shortfall of 0.01, which is added to the last installment. A negative difference is
            // left as is.
            decimal Diferenca = ValorRestante - Resultado.Skip(listaPagamentos == null ? 0 : listaPagamentos.Count).Sum(v => v.ValorPago);
            if (Diferenca > 0)
            {
                VendaPag vpg = Resultado.LastOrDefault();
                if (vpg != null)
                {
                    vpg.ValorPago += Diferenca;
                    vpg.ValorInformado += Diferenca;
                }
            }

            // Sequencia runs from 1 across every entry, including the given payments.
            for (int i = 0; i <= Resultado.Count - 1; i++)
                Resultado[i].Sequencia = i + 1;

            return Resultado;
        }
    }
}
