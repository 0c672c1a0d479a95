-- cantina.mdb, the cantina database (SQL-Server provider, Initial Catalog=cantina): SQLite schema read by the System.Data.OleDb stand-in (stubs/OleDb), which makes cantina.mdb from it when the file is missing.
CREATE TABLE "creditos" (
  "saldo" CURRENCY,
  "lançamento" INTEGER,
  "transaction_id" TEXT(255),
  "a_id" INTEGER,
  "user_id" INTEGER,
  "a_rgm" INTEGER,
  "data" DATETIME,
  "credito" CURRENCY,
  "datamov" DATETIME,
  "SaldoAnterior" CURRENCY
);
CREATE TABLE "vendas" (
  "a_rgm" DOUBLE,
  "pedido" DOUBLE,
  "produto" TEXT(255),
  "descrição" TEXT(255),
  "qtde" DOUBLE,
  "valor" CURRENCY,
  "data" DATETIME,
  "contador" INTEGER
);
CREATE TABLE clientes (a_rgm INTEGER, nome TEXT(100), saldo CURRENCY);
CREATE TABLE movimento (a_rgm INTEGER, data DATETIME, saldo_anterior CURRENCY, lancamento CURRENCY, saldo_atual CURRENCY);
