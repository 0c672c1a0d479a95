-- SAT.mdb, the CF-e sent by SAT: SQLite schema read by the System.Data.OleDb stand-in (stubs/OleDb), which makes SAT.mdb from it when the file is missing.
CREATE TABLE "PedidosSAT" (
  "nCFe" DOUBLE,
  "vicms" CURRENCY,
  "Pedido" INTEGER,
  "Contador" INTEGER,
  "Data" DATETIME,
  "Hora" DATETIME,
  "Flag" TEXT(255),
  "Motivo" TEXT(255),
  "Chave" TEXT(255),
  "Valor" CURRENCY,
  "CPF" TEXT(255)
);
