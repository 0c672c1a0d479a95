-- Estrutura do banco pdv: as tabelas e colunas que o PDV lê e grava.
-- Roda por Util.CriarEstruturaDB (conexão sem banco) e de novo pelo DbUp, por isso só cria o que falta.
USE pdv;

CREATE TABLE IF NOT EXISTS configuracao (
  ID INT AUTO_INCREMENT PRIMARY KEY,
  CNPJ VARCHAR(18), IE VARCHAR(20), NomeFantasia VARCHAR(60), RazaoSocial VARCHAR(60),
  Logradouro VARCHAR(60), Numero VARCHAR(10), Bairro VARCHAR(60), UF CHAR(2), CEP VARCHAR(9),
  CidadeNome VARCHAR(60), CidadeCodigo INT NOT NULL DEFAULT 0, Telefone VARCHAR(20), Celular VARCHAR(20),
  RegimeTributario VARCHAR(40), ClientePadraoID INT NULL,
  ImpressoraModelo VARCHAR(30), ImpressoraPorta VARCHAR(30),
  ImpressoraTimeout INT NOT NULL DEFAULT 0, ImpressoraVelocidade INT NOT NULL DEFAULT 0,
  BalancaModelo VARCHAR(30), BalancaPorta VARCHAR(30), BalancaTimeout INT NOT NULL DEFAULT 0,
  BalancaVelocidade INT NOT NULL DEFAULT 0, BalancaCapturaAuto TINYINT(1) NOT NULL DEFAULT 0,
  NFCeCertificado VARCHAR(250), NFCeAmbiente VARCHAR(30), NFCeIDCSC VARCHAR(10), NFCeNumeroCSC VARCHAR(40),
  BalancaPrefixo INT NOT NULL DEFAULT 0, BalancaTipoCaptura VARCHAR(20), BalancaTamanhoCodigo INT NOT NULL DEFAULT 0,
  BalancaOrigemCodigo VARCHAR(20), VersaoDB INT NOT NULL DEFAULT 0,
  ConferirCaixa TINYINT(1) NOT NULL DEFAULT 0, ConsultarLimiteCredito TINYINT(1) NOT NULL DEFAULT 0,
  ConsultarInadimplente TINYINT(1) NOT NULL DEFAULT 0, DiasCarenciaInadimplencia INT NOT NULL DEFAULT 0,
  ExibirRetornoNFCe TINYINT(1) NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS conf_ecf (
  ID INT AUTO_INCREMENT PRIMARY KEY,
  EnderecoCompleto VARCHAR(120), Bairro VARCHAR(60), CartaoCNPJ VARCHAR(20), CartaoCPF VARCHAR(20),
  CartaoChequePre VARCHAR(20), CartaoConvenio VARCHAR(20), CartaoFidelidade VARCHAR(20),
  CartaoValePresente VARCHAR(20), CartaoValeDesconto VARCHAR(20), CartaoOutros VARCHAR(20),
  CartaoPedidos VARCHAR(20), CartaoVale VARCHAR(20), CartaoDebitos VARCHAR(20), Sincronizado TINYINT(1) DEFAULT 0,
  SiglaUF CHAR(2), CimestreMaisRecente VARCHAR(10), NovaTributacao TINYINT(1) DEFAULT 0,
  Limite_Influencia_Desconto DECIMAL(15,2) DEFAULT 0, AcreDescEmRealPercen VARCHAR(10)
);

CREATE TABLE IF NOT EXISTS parametros (
  PDV_ATUALIZACAO CHAR(1), CHECKOUT_AT DATETIME NULL, CHECKOUT_BY VARCHAR(60),
  _VERSAO DECIMAL(15,4) DEFAULT 0, ID_VERSAO_SISTEMA INT DEFAULT 0
);

CREATE TABLE IF NOT EXISTS pdv_terminal (
  id INT AUTO_INCREMENT PRIMARY KEY, descricao VARCHAR(60), modo_trabalho_fiscal VARCHAR(10),
  nfce_serie INT NULL, nfce_ultimo_numero INT NULL
);

CREATE TABLE IF NOT EXISTS pdv_titulos (
  id INT AUTO_INCREMENT PRIMARY KEY, titulo VARCHAR(60), tipo VARCHAR(30), codigo_pdv INT NULL,
  processador_tef VARCHAR(30) NOT NULL DEFAULT ''
);

CREATE TABLE IF NOT EXISTS planopagamento (
  ID INT AUTO_INCREMENT PRIMARY KEY, Descricao VARCHAR(60), QtdeParcelas INT NOT NULL DEFAULT 1,
  IntervaloDias INT NOT NULL DEFAULT 30, TituloEntradaID INT NULL, TituloRestanteID INT NULL,
  ExigirValorEntrada TINYINT(1) NOT NULL DEFAULT 0
);

-- Operadores: login (frmLogin, senha em MD5 como Util.CalcularMD5) e permissões (Util.VerificarPermissao).
CREATE TABLE IF NOT EXISTS usuarios (
  usu_codigo INT AUTO_INCREMENT PRIMARY KEY, usu_nome VARCHAR(60), usu_login VARCHAR(30) NOT NULL UNIQUE,
  usu_senha VARCHAR(32), usu_conta VARCHAR(20),
  op_cancelarVenda TINYINT(1) NOT NULL DEFAULT 0, op_cancelarItem TINYINT(1) NOT NULL DEFAULT 0,
  op_excedente TINYINT(1) NOT NULL DEFAULT 0, op_inadimplente TINYINT(1) NOT NULL DEFAULT 0,
  op_alterarpreco TINYINT(1) NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS produto (
  ID INT AUTO_INCREMENT PRIMARY KEY, CodigoBarra VARCHAR(14), Descricao VARCHAR(120),
  ValorVenda DECIMAL(15,2) NOT NULL DEFAULT 0, NCM VARCHAR(8), CFOP VARCHAR(4), Unidade VARCHAR(6),
  CST VARCHAR(3), Origem INT NOT NULL DEFAULT 0, ModalidadeBC INT NOT NULL DEFAULT 0,
  ModalidadeBCST INT NOT NULL DEFAULT 0, CST_PIS VARCHAR(2), CST_COFINS VARCHAR(2),
  ForcarDefinirPreco TINYINT(1) NOT NULL DEFAULT 0, AliquotaECF VARCHAR(5), CEST VARCHAR(7),
  CodigoReferencia VARCHAR(20), NCM_ImpostoExterior DECIMAL(7,2) NULL, NCM_ImpostoFederal DECIMAL(7,2) NULL,
  NCM_ImpostoEstadual DECIMAL(7,2) NULL, NCM_ImpostoMunicipal DECIMAL(7,2) NULL,
  Inativo TINYINT(1) NOT NULL DEFAULT 0, promocaoItemID INT NULL
);

CREATE TABLE IF NOT EXISTS promocao (
  ID INT AUTO_INCREMENT PRIMARY KEY, PercentualDesconto DECIMAL(7,2) NOT NULL DEFAULT 0,
  inativo TINYINT(1) NOT NULL DEFAULT 0, DataInicial DATE, DataFinal DATE,
  Segunda INT, Terca INT, Quarta INT, Quinta INT, Sexta INT, Sabado INT, Domingo INT
);

CREATE TABLE IF NOT EXISTS cliente (
  CliID INT AUTO_INCREMENT PRIMARY KEY, CliTipoPessoa CHAR(1), CliCNPJCPF VARCHAR(18), CliIERG VARCHAR(20),
  CliNomeFantasia VARCHAR(60), CliRazaoSocial VARCHAR(60), CliLogradouro VARCHAR(60), CliNumero VARCHAR(10),
  CliBairro VARCHAR(60), CliCidadeIBGE INT NULL, CliInativo TINYINT(1) NOT NULL DEFAULT 0, CliCEP VARCHAR(9)
);

CREATE TABLE IF NOT EXISTS cidades (
  CidadeID INT AUTO_INCREMENT PRIMARY KEY, CidadeNome VARCHAR(60), UF CHAR(2), CidadeIBGE INT
);

CREATE TABLE IF NOT EXISTS uf (ID_UF INT AUTO_INCREMENT PRIMARY KEY, UF CHAR(2));

CREATE TABLE IF NOT EXISTS cidade (
  ID_CIDADE INT AUTO_INCREMENT PRIMARY KEY, NOME_CIDADE VARCHAR(60), CIDADE_CODIGO_IBGE INT NULL, ID_UF INT
);

CREATE TABLE IF NOT EXISTS estado (
  ID INT AUTO_INCREMENT PRIMARY KEY, nome VARCHAR(60), uf CHAR(2), aliquota_ibs DECIMAL(7,2) NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS ncm (
  CodigoNCM VARCHAR(10) PRIMARY KEY, Descricao VARCHAR(250), TribImportado DECIMAL(7,2) NOT NULL DEFAULT 0,
  TribFederal DECIMAL(7,2) NOT NULL DEFAULT 0, TribEstadual DECIMAL(7,2) NOT NULL DEFAULT 0,
  TribMunicipal DECIMAL(7,2) NOT NULL DEFAULT 0, NCM_EX_NBM_ANTERIOR VARCHAR(10)
);

CREATE TABLE IF NOT EXISTS classificacao_tributaria (
  codigo_classificacao_tributaria VARCHAR(6) PRIMARY KEY, descricao_codigo_classificacao_tributaria VARCHAR(250),
  codigo_situacao_tributaria VARCHAR(3), descricao_situacao_tributaria VARCHAR(250),
  exige_tributacao TINYINT(1) DEFAULT 0, reducao_bc_cst TINYINT(1) DEFAULT 0, reducao_aliquota TINYINT(1) DEFAULT 0,
  transferencia_credito TINYINT(1) DEFAULT 0, diferimento TINYINT(1) DEFAULT 0, monofasica TINYINT(1) DEFAULT 0,
  credito_presumido_ibs_zfm TINYINT(1) DEFAULT 0, ajuste_competencia TINYINT(1) DEFAULT 0,
  percentual_reducao_ibs DECIMAL(7,2) DEFAULT 0, percentual_reducao_cbs DECIMAL(7,2) DEFAULT 0,
  tributacao_regular TINYINT(1) DEFAULT 0, credito_presumido TINYINT(1) DEFAULT 0, estorno_credito TINYINT(1) DEFAULT 0,
  tributacao_monofasica_normal TINYINT(1) DEFAULT 0, tributacao_monofasica_sujeita_retencao TINYINT(1) DEFAULT 0,
  tributacao_monofasica_retida_anteriormente TINYINT(1) DEFAULT 0,
  tributacao_monofasica_combustivel_diferimento TINYINT(1) DEFAULT 0, tipo_aliquota VARCHAR(30),
  nfe TINYINT(1) DEFAULT 0, nfce TINYINT(1) DEFAULT 0, cte TINYINT(1) DEFAULT 0, cte_os TINYINT(1) DEFAULT 0,
  bpe TINYINT(1) DEFAULT 0, nf3e TINYINT(1) DEFAULT 0, nfcom TINYINT(1) DEFAULT 0, nfse TINYINT(1) DEFAULT 0,
  bpe_tm TINYINT(1) DEFAULT 0, bpe_ta TINYINT(1) DEFAULT 0, nfag TINYINT(1) DEFAULT 0, nfs_via TINYINT(1) DEFAULT 0,
  nfabi TINYINT(1) DEFAULT 0, nfgas TINYINT(1) DEFAULT 0, dere TINYINT(1) DEFAULT 0,
  numero_anexo VARCHAR(10), url_legislacao VARCHAR(250)
);

CREATE TABLE IF NOT EXISTS tipomovimentacao (Id INT AUTO_INCREMENT PRIMARY KEY, Descricao VARCHAR(60));

CREATE TABLE IF NOT EXISTS tributo (
  ID INT AUTO_INCREMENT PRIMARY KEY, Descricao VARCHAR(60), CST VARCHAR(3), CSOSN VARCHAR(3), CFOP VARCHAR(4),
  Aliquota DECIMAL(7,2) NOT NULL DEFAULT 0, AliquotaECF VARCHAR(5),
  SubstituicaoTributaria TINYINT(1) NOT NULL DEFAULT 0, ReducaoBC DECIMAL(7,2) NOT NULL DEFAULT 0, Uuid VARCHAR(36)
);

CREATE TABLE IF NOT EXISTS tributotipomovimentacao (
  ID INT AUTO_INCREMENT PRIMARY KEY, TributoId INT NOT NULL, TipoMovimentacaoId INT NOT NULL
);

CREATE TABLE IF NOT EXISTS tributotipomovimentacaosai (
  TributoTipoMovSaiId INT AUTO_INCREMENT PRIMARY KEY, TributoTipoMovId INT NOT NULL, UF CHAR(2),
  CST_ICMS VARCHAR(3), CST_PIS VARCHAR(2), CST_COFINS VARCHAR(2), CST_IPI VARCHAR(2),
  AliquotaEstadual DECIMAL(7,2) NOT NULL DEFAULT 0, AliquotaInterestadual DECIMAL(7,2) NOT NULL DEFAULT 0,
  ReducaoBC DECIMAL(7,2) NOT NULL DEFAULT 0, CFOP VARCHAR(4), ModeloDocumento VARCHAR(2), UUID VARCHAR(36),
  Status TINYINT(1) NOT NULL DEFAULT 1
);

-- Movimento de caixa (sessão do operador) e seus totais por título.
CREATE TABLE IF NOT EXISTS ecf_movimento (
  ID INT AUTO_INCREMENT PRIMARY KEY, Operador INT NOT NULL, DataAbertura DATE, HoraAbertura VARCHAR(10),
  ValorAbertura DECIMAL(15,2) NOT NULL DEFAULT 0, Status CHAR(1) NOT NULL DEFAULT 'A', CodigoRetaguarda VARCHAR(40),
  DataFechamento DATE NULL, HoraFechamento VARCHAR(10), TotalSuprimento DECIMAL(15,2) NOT NULL DEFAULT 0,
  TotalSangria DECIMAL(15,2) NOT NULL DEFAULT 0, TotalEntrada DECIMAL(15,2) NOT NULL DEFAULT 0,
  TotalSaida DECIMAL(15,2) NOT NULL DEFAULT 0, Saldo DECIMAL(15,2) NOT NULL DEFAULT 0,
  SincAbertura TINYINT(1) NOT NULL DEFAULT 0, SincFechamento TINYINT(1) NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS ecf_movimento_titulo (
  ID INT AUTO_INCREMENT PRIMARY KEY, MovimentoID INT, IdTitulo INT NOT NULL, CodigoRetaguarda VARCHAR(40),
  ValorEntrada DECIMAL(15,2) NOT NULL DEFAULT 0, ValorSaida DECIMAL(15,2) NOT NULL DEFAULT 0,
  Saldo DECIMAL(15,2) NOT NULL DEFAULT 0, ValorConferencia DECIMAL(15,2) NOT NULL DEFAULT 0,
  ValorDiferenca DECIMAL(15,2) NOT NULL DEFAULT 0
);

-- Suprimento e sangria (frmSuprimentoSangria) somam no mesmo movimento, pelos nomes antigos.
CREATE OR REPLACE VIEW tb_caixa_movimento AS
  SELECT ID AS ca_mov_id, TotalSuprimento AS ca_mov_tt_suprimento, TotalSangria AS ca_mov_tt_sangria
  FROM ecf_movimento;

CREATE TABLE IF NOT EXISTS tb_suprimento (
  su_id INT AUTO_INCREMENT PRIMARY KEY, su_vendedor_id INT, su_movimento_id INT, su_data DATE, su_hora VARCHAR(10),
  su_valor DECIMAL(15,2) NOT NULL DEFAULT 0, su_tipo VARCHAR(60), su_obs VARCHAR(250), su_ide_id INT
);

-- Venda e seus itens, pagamentos e NFC-e.
CREATE TABLE IF NOT EXISTS venda (
  ID INT AUTO_INCREMENT PRIMARY KEY, DataVenda DATE, Horavenda VARCHAR(10),
  ValorBruto DECIMAL(15,2) NOT NULL DEFAULT 0, ValorDesconto DECIMAL(15,2) NOT NULL DEFAULT 0,
  ValorAcrescimo DECIMAL(15,2) NOT NULL DEFAULT 0, ValorLiquido DECIMAL(15,2) NOT NULL DEFAULT 0,
  ValorProdutos DECIMAL(15,2) NOT NULL DEFAULT 0, ValorPago DECIMAL(15,2) NOT NULL DEFAULT 0,
  Status VARCHAR(20), NFCeNumero INT NULL, NFCeSerie VARCHAR(12), NFCeChaveAcesso VARCHAR(44), NFCeRetorno TEXT,
  Sincronizado TINYINT(1) NOT NULL DEFAULT 0, EmissorFiscal VARCHAR(10), ClienteTipoPessoa CHAR(1),
  ClienteID INT NULL, ClienteCNPJCPF VARCHAR(18), ClienteNome VARCHAR(60), ClienteEndereco VARCHAR(60),
  ClienteNumero VARCHAR(10), ClienteBairro VARCHAR(60), ClienteUF CHAR(2), ClienteCidadeID INT NULL,
  ClienteIERG VARCHAR(20), ClienteCEP VARCHAR(9), MovimentoID INT NOT NULL DEFAULT 0, UsuarioID INT,
  BaseICMS DECIMAL(15,2) NOT NULL DEFAULT 0, ValorICMS DECIMAL(15,2) NOT NULL DEFAULT 0,
  BasePIS DECIMAL(15,2) NOT NULL DEFAULT 0, ValorPIS DECIMAL(15,2) NOT NULL DEFAULT 0,
  BaseCOFINS DECIMAL(15,2) NOT NULL DEFAULT 0, ValorCOFINS DECIMAL(15,2) NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS vendaitem (
  ID INT AUTO_INCREMENT PRIMARY KEY, VendaID INT NOT NULL, Sequencia INT NOT NULL DEFAULT 0, Codigo VARCHAR(14),
  ProdutoID INT NOT NULL DEFAULT 0, Descricao VARCHAR(120), Quantidade DECIMAL(15,3) NOT NULL DEFAULT 0,
  ValorUnitario DECIMAL(15,2) NOT NULL DEFAULT 0, ValorBruto DECIMAL(15,2) NOT NULL DEFAULT 0,
  ValorDesconto DECIMAL(15,2) NOT NULL DEFAULT 0, DescontoVenda DECIMAL(15,2) NOT NULL DEFAULT 0,
  AcrescimoVenda DECIMAL(15,2) NOT NULL DEFAULT 0, ValorLiquido DECIMAL(15,2) NOT NULL DEFAULT 0,
  Unidade VARCHAR(6), Cancelado TINYINT(1) NOT NULL DEFAULT 0,
  BaseICMS DECIMAL(15,2) NOT NULL DEFAULT 0, AliquotaICMS DECIMAL(7,2) NOT NULL DEFAULT 0,
  ValorICMS DECIMAL(15,2) NOT NULL DEFAULT 0, BasePIS DECIMAL(15,2) NOT NULL DEFAULT 0,
  AliquotaPIS DECIMAL(7,2) NOT NULL DEFAULT 0, ValorPIS DECIMAL(15,2) NOT NULL DEFAULT 0,
  BaseCOFINS DECIMAL(15,2) NOT NULL DEFAULT 0, AliquotaCOFINS DECIMAL(7,2) NOT NULL DEFAULT 0,
  ValorCOFINS DECIMAL(15,2) NOT NULL DEFAULT 0, CST VARCHAR(3), CFOP VARCHAR(4),
  TribImportado DECIMAL(15,2) NOT NULL DEFAULT 0, TribFederal DECIMAL(15,2) NOT NULL DEFAULT 0,
  TribEstadual DECIMAL(15,2) NOT NULL DEFAULT 0, TribMunicipal DECIMAL(15,2) NOT NULL DEFAULT 0,
  TotalTributos DECIMAL(15,2) NOT NULL DEFAULT 0, NCM VARCHAR(8), CEST VARCHAR(7)
);

CREATE TABLE IF NOT EXISTS vendapag (
  ID INT AUTO_INCREMENT PRIMARY KEY, VendaID INT NOT NULL, TituloID INT, TituloTipo VARCHAR(30),
  TituloDescricao VARCHAR(60), Sequencia INT NOT NULL DEFAULT 0, DataVencimento DATE,
  ValorInformado DECIMAL(15,2) NOT NULL DEFAULT 0, ValorPago DECIMAL(15,2) NOT NULL DEFAULT 0,
  GerenciadorTEF VARCHAR(30), Rede VARCHAR(60), Administradora VARCHAR(60), TipoOperacao VARCHAR(20),
  CodigoAutorizacao VARCHAR(40), NSU VARCHAR(40)
);

CREATE TABLE IF NOT EXISTS vendanfce (
  ID INT AUTO_INCREMENT PRIMARY KEY, VendaID INT NOT NULL, Numero INT NOT NULL, Serie INT NOT NULL,
  NumeroProtocolo VARCHAR(20), RecebidoEm DATETIME NULL, ChaveAcesso VARCHAR(44), MensagemSefaz TEXT,
  Xml LONGTEXT, Status VARCHAR(30), Codigo VARCHAR(8), TerminalID INT NULL
);

-- Nomes antigos usados pela tela de venda e pelo emissor não fiscal.
CREATE TABLE IF NOT EXISTS tb_venda (id INT PRIMARY KEY);

CREATE OR REPLACE VIEW tb_produto AS
  SELECT ID, CodigoBarra, Descricao, ValorVenda AS valorvenda, 1 - Inativo AS ativo FROM produto;

CREATE TABLE IF NOT EXISTS tb_vd_mestre (ID INT PRIMARY KEY, FECHAMENTO TIME NULL);

-- Sincronização com a retaguarda.
CREATE TABLE IF NOT EXISTS sincronizacao (
  ID INT AUTO_INCREMENT PRIMARY KEY, Tabela VARCHAR(60) NOT NULL, Sequencia BIGINT NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS usuario (ID INT PRIMARY KEY, CodigoRetaguarda VARCHAR(40));
CREATE TABLE IF NOT EXISTS produtos (ID INT PRIMARY KEY, CodigoRetaguarda VARCHAR(40));
CREATE TABLE IF NOT EXISTS titulo (ID INT PRIMARY KEY, CodigoRetaguarda VARCHAR(40));
CREATE TABLE IF NOT EXISTS plano_pagamento (ID INT PRIMARY KEY, CodigoRetaguarda VARCHAR(40));
CREATE TABLE IF NOT EXISTS conf_terminal (ID INT PRIMARY KEY, CodigoRetaguarda VARCHAR(40));

CREATE TABLE IF NOT EXISTS ecf_venda (
  ID INT AUTO_INCREMENT PRIMARY KEY, CodigoUnicoVenda VARCHAR(40), VendaSincronizada TINYINT(1) NOT NULL DEFAULT 0
);
CREATE TABLE IF NOT EXISTS ecf_venda_detalhe (ID INT AUTO_INCREMENT PRIMARY KEY, ECF_VendaCabecalho_ID INT NOT NULL);
CREATE TABLE IF NOT EXISTS ecf_venda_receber (ID INT AUTO_INCREMENT PRIMARY KEY, ecf_venda_ID INT NOT NULL);
