-- Dados sem os quais o PDV não inicia: a configuração da empresa, um terminal NFC-e, os operadores
-- (caixa/123 e gerente/456, senhas em MD5 como Util.CalcularMD5), os títulos de pagamento e um plano a prazo.
-- NFCeCertificado é o titular do certificado que o setup.sh põe no repositório CurrentUser\My.
INSERT INTO configuracao (ID, CNPJ, IE, NomeFantasia, RazaoSocial, Logradouro, Numero, Bairro, UF, CEP,
  CidadeNome, CidadeCodigo, Telefone, Celular, RegimeTributario, ClientePadraoID, ImpressoraModelo, ImpressoraPorta,
  ImpressoraTimeout, ImpressoraVelocidade, BalancaModelo, BalancaPorta, BalancaTimeout, BalancaVelocidade,
  BalancaCapturaAuto, NFCeCertificado, NFCeAmbiente, NFCeIDCSC, NFCeNumeroCSC, BalancaPrefixo, BalancaTipoCaptura,
  BalancaTamanhoCodigo, BalancaOrigemCodigo, VersaoDB, ConferirCaixa, ConsultarLimiteCredito, ConsultarInadimplente,
  DiasCarenciaInadimplencia, ExibirRetornoNFCe)
VALUES (1, '11222333000181', '111111111111', 'EMPRESA TESTE', 'EMPRESA TESTE LTDA', 'RUA DAS FLORES', '100', 'CENTRO',
  'SP', '01001000', 'SAO PAULO', 3550308, '1133334444', '11999998888', '1 - Simples Nacional', NULL, '', '',
  3, 9600, '', '', 3, 9600, 0,
  'CN=EMPRESA TESTE LTDA:11222333000181, O=EMPRESA TESTE LTDA, C=BR', '2 - Homologacao', '000001',
  '0123456789ABCDEF0123456789ABCDEF0123', 2, 'VALOR', 0, 'ID', 1, 1, 0, 0, 0, 0);

INSERT INTO pdv_terminal (id, descricao, modo_trabalho_fiscal, nfce_serie, nfce_ultimo_numero)
VALUES (1, 'CAIXA 01', 'NFE', 1, 0);

INSERT INTO usuarios (usu_codigo, usu_nome, usu_login, usu_senha, usu_conta, op_cancelarVenda, op_cancelarItem,
  op_excedente, op_inadimplente, op_alterarpreco) VALUES
  (1, 'OPERADOR DE CAIXA', 'caixa', '202CB962AC59075B964B07152D234B70', '1', 0, 0, 0, 0, 0),
  (2, 'GERENTE', 'gerente', '250CF8B51C773F3F8DC8B4BE867A9A02', '2', 1, 1, 1, 1, 1);

INSERT INTO pdv_titulos (id, titulo, tipo, codigo_pdv, processador_tef) VALUES
  (1, 'DINHEIRO', 'DINHEIRO', 1, ''),
  (2, 'CHEQUE', 'CHEQUE', 2, ''),
  (3, 'CARTAO', 'CARTAO', 3, 'TEFDial'),
  (4, 'CREDIARIO', 'CREDIARIO', 4, '');

INSERT INTO planopagamento (ID, Descricao, QtdeParcelas, IntervaloDias, TituloEntradaID, TituloRestanteID, ExigirValorEntrada)
VALUES (1, '3X 30 DIAS', 3, 30, 1, 4, 0);

INSERT INTO uf (ID_UF, UF) VALUES (1, 'SP');
INSERT INTO cidade (ID_CIDADE, NOME_CIDADE, CIDADE_CODIGO_IBGE, ID_UF) VALUES (1, 'SAO PAULO', 3550308, 1);
INSERT INTO cidades (CidadeID, CidadeNome, UF, CidadeIBGE) VALUES (1, 'SAO PAULO', 'SP', 3550308);
