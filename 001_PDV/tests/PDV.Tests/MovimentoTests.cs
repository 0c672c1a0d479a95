/*
 * Opens a register movement straight in the database, with a cash and a card payment, then checks
 * the cash totals that Movimento works out, and that closing it with a counted amount marks it
 * closed and records the difference.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Dapper;
using PDV.Modelos;
using Xunit;

namespace PDV.Tests
{
    // Closing the register totals the session per payment type (MariaDB from .ci/run, schema pdv).
    public class MovimentoTests : IClassFixture<BancoPdv>
    {
        [Fact]
        public void FechamentoTotalizaVendasAberturaSuprimentoESangria()
        {
            AppInfo.Local = "127.0.0.1";
            // A random operator keeps CarregarMovimentoAberto from finding an open movement that
            // another run left behind.
            int operador = new Random().Next(100000, 999999);
            using (var cn = Conexao.Inicializar(AppInfo.Local))
            {
                cn.Connection.Execute("INSERT INTO ecf_movimento (Operador, DataAbertura, HoraAbertura, ValorAbertura, TotalSuprimento, TotalSangria, Status) VALUES (@operador, CURDATE(), '08:00', 100, 50, 30, 'A')", new { operador });
                // LAST_INSERT_ID is kept per connection in MariaDB, so it is read on the same
                // connection right after each insert.
                int movimentoID = cn.Connection.ExecuteScalar<int>("SELECT LAST_INSERT_ID()");
                cn.Connection.Execute("INSERT INTO venda (DataVenda, Status, MovimentoID) VALUES (CURDATE(), 'ABERTO', @movimentoID)", new { movimentoID });
                int vendaID = cn.Connection.ExecuteScalar<int>("SELECT LAST_INSERT_ID()");
                // Cash: 50 handed over for 40 owed; card: 60.
                cn.Connection.Execute("INSERT INTO vendapag (VendaID, TituloID, ValorInformado, ValorPago) VALUES (@vendaID, 1, 50, 40), (@vendaID, 3, 60, 60)", new { vendaID });
            }

            var movimento = Movimento.CarregarMovimentoAberto(operador);
            var caixa = movimento.CarregarTitulos().Single(t => t.TituloID == 1);
            // 190 is the opening 100 plus the supply of 50 plus the 40 paid in cash, not the 50
            // handed over; the balance of 160 then takes off the 30 withdrawn.
            Assert.Equal(190m, caixa.ValorEntrada);
            Assert.Equal(160m, caixa.Saldo);

            movimento.FinalizarMovimento(new List<MovimentoTitulo> { new MovimentoTitulo { TituloID = 1, ValorConferencia = 150m } });

            Assert.Null(Movimento.CarregarMovimentoAberto(operador));
            var fechado = Movimento.CarregarMovimentoPorID(movimento.ID);
            Assert.Equal("F", fechado.Status);
            // 220 adds the card's 60 to the cash balance of 160; the cash difference of -10 is the
            // 150 counted minus those 160.
            Assert.Equal(220m, fechado.Saldo);
            Assert.Equal(-10m, fechado.CarregarTitulos().Single(t => t.TituloID == 1).ValorDiferenca);
        }
    }
}
