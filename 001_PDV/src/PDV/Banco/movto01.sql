-- movto01.mdb, stock movements kept apart: SQLite schema read by the System.Data.OleDb stand-in (stubs/OleDb), which makes movto01.mdb from it when the file is missing.
CREATE TABLE "Movimento" (
  "a_rgm" INTEGER,
  "data" DATETIME,
  "saldo_anterior" CURRENCY,
  "saldo_atual" CURRENCY,
  "CodPro" TEXT(255),
  "lançamento" INTEGER,
  "referência" TEXT(255),
  "tipo" TEXT(255),
  "CliFor" INTEGER,
  "NumDoc" TEXT(255),
  "qte" DOUBLE,
  "Custo" CURRENCY,
  "ValUnitário" CURRENCY,
  "desconto" CURRENCY,
  "acrescimo" CURRENCY,
  "atualizado" TEXT(255),
  "vendedor" INTEGER,
  "Hora" DATETIME,
  "qteAnterior" DOUBLE,
  "cliente" TEXT(255)
);
