' Product and stock record of public fields covering identifiers, stock quantities, costs and
' prices, tax settings and the newer IBS/CBS values, with no logic.
Namespace Pdv.Model
Public Class Produtos
    Public estoque_codigo As String
    Public estoque_referência As String
    Public estoque_descrição As String
    Public estoque_descrição2 As String
    Public estoque_DescrReduzida As String
    Public estoque_CodBarras As String
    ''' <summary>
    ''' Estoque_Anterior, entradas and Saídas are separate Decimals; no current balance is stored or
    ''' computed here, so callers must derive any balance from them.
    ''' </summary>
    Public Estoque_Anterior As Decimal
    Public entradas As Decimal
    Public Saídas As Decimal
    Public estoque_reserva As Decimal
    Public estoque_minimo As Decimal
    Public estoque_pedido As Decimal
    Public estoque_custoMédio As Decimal
    Public estoque_CustoReposição As Decimal
    Public estoque_avista As Decimal
    Public estoque_tabela As Decimal
    Public estoque_promocao As Decimal
    Public estoque_desconto As Decimal
    Public estoque_clafiscal As String
    Public estoque_pesoliq As Decimal
    Public estoque_pesobru As Decimal
    Public estoque_unidade As String
    Public estoque_codfor As String
    Public estoque_ultdata As Date
    ''' <summary>
    ''' estoque_ultqte and estoque_ultprazo are Strings although estoque_ultcusto beside them is
    ''' Decimal, so quantity arithmetic needs parsing first.
    ''' </summary>
    Public estoque_ultqte As String
    Public estoque_ultcusto As Decimal
    Public estoque_ultprazo As String
    Public estoque_linha As String
    Public estoque_setor As String
    Public estoque_figura As String
    Public estoque_memo As String
    Public estoque_icms As Decimal
    Public estoque_Cadastro As Date
    Public estoque_UltVenda As Date
    Public estoque_margem As Decimal
    Public estoque_margem2 As Decimal
    Public estoque_margem3 As Decimal
    Public estoque_marca As String
    ''' <summary>
    ''' estoque_grade and estoque_ativo are Booleans, so estoque_ativo reads False on a fresh
    ''' instance until assigned.
    ''' </summary>
    Public estoque_grade As Boolean
    Public estoque_ativo As Boolean
    Public Moeda As Decimal
    Public estoque_local As String
    Public TipoProduto As String
    Public SitTributária As String
    ''' <summary>
    ''' decimais is text, so any numeric use needs parsing.
    ''' </summary>
    Public decimais As String
    Public comissionar As Boolean
    Public BaixaEstoque As Boolean
    Public IcmsBaseCalc As Decimal
    Public SubstTributária As String
    Public CodSubstTributária As String
    ''' <summary>
    ''' SubstMargem is text while IcmsSubsTTrib and the other rates are Decimal.
    ''' </summary>
    Public SubstMargem As String
    Public SitTribIpi As String
    Public CodEnquadIPi As String
    Public ModalBCIcms As String
    Public ModalBCIcmsSubst As String
    Public IcmsSubsTTrib As Decimal
    Public cfop As String
    Public NCM As String
    Public PerComissao As Decimal
    Public Tributo As Decimal
    Public TributoST As Decimal
    Public Cest As String
    Public pacote As Decimal


    ' ---------------------------------------------- Itens Relacionados a Reforma Tributária ------------------------------

    Public IBS_CST As String
    ''' <summary>
    ''' IBS_CST and IBS_cClassTrib are text codes, while the two aliq fields hold rates as Decimal;
    ''' all start as Nothing or zero.
    ''' </summary>
    Public IBS_cClassTrib As String
    Public IBS_aliqIBS As Decimal
    Public IBS_aliqCBS As Decimal
    Public CBenef As String  '//Alfanumérico:8(88888.99.00)     priority:5.01
End Class
End Namespace
