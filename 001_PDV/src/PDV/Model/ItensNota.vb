Namespace Pdv.Model
''' <summary>
''' Invoice item line with the per-item taxes. Decimals default to zero and Strings to Nothing.
''' </summary>
Public Class ItensNota
    Public CodigoCliente As Integer
    Public NúmeroDaNota As String
    Public Código As String
    Public lançamento As Integer
    Public Descrição As String
    Public Qtde As Decimal
    Public Un As String
    Public Unitário As Decimal
    Public Total As Decimal
    Public PercIcms As Decimal
    Public PerIpi As Decimal
    ''' <summary>
    ''' Classificação and clafiscal are distinct fields; setting one does not set the other.
    ''' </summary>
    Public Classificação As String
    Public BaseIcms As Decimal
    Public BaseIpi As Decimal
    Public ValIcms As Decimal
    Public ValIpi As Decimal
    Public flag As String
    Public NumPedido As Integer
    Public PercIcmsSubst As Decimal
    Public PercRedIcmsSubst As Decimal
    Public BaseIcmsSubst As Decimal
    Public MargemIcmsSubst As Decimal
    Public PercRedBaseIcms As Decimal
    ''' <summary>
    ''' ValIcmsSubst and ValorIcmsSubst are separate fields, and so are IcmsSubstTrib and
    ''' PercIcmsSubst. Each must be filled on its own.
    ''' </summary>
    Public ValIcmsSubst As Decimal
    Public ValPis As Decimal
    Public ValCofins As Decimal
    Public IcmsSubstTrib As Decimal
    Public seq As Integer
    Public cfop As String
    Public ValorIcmsSubst As Decimal
    Public desconto As Decimal
    Public clafiscal As String
    ''' <summary>
    ''' SitTrib and Sittributária are separate fields; a value written to one is not seen through
    ''' the other.
    ''' </summary>
    Public SitTrib As String
    Public Sittributária As String
    ''' <summary>
    ''' rateioFrete, RateioDesconto and RateioDespesas hold this item's share of the invoice-level
    ''' amounts.
    ''' </summary>
    Public rateioFrete As Decimal
    Public CompoeTotal As String
    Public PedidoCompra As String
    Public ItemCompra As String
    Public PCredSN As Decimal
    Public vCredICMSSN As Decimal
    Public RateioDesconto As Decimal
    Public RateioDespesas As Decimal
    Public SitTribIpi As String
    Public cEnqIpi As String
    Public Imposto As Decimal
    Public DifICMS As Decimal
    ''' <summary>
    ''' Per-item counterparts of the same-named fields on Fatura.
    ''' </summary>
    Public vBCUFDest As Decimal
    Public pICMSInter As Decimal
    Public vICMSUFDest As Decimal
    Public vICMSUFRemet As Decimal
    Public vFCPUFDest As Decimal
    Public CEST As String
    Public InfAdicional As String
    Public CSTPis As String
    Public CSTCofins As String
    Public vIPIDevolvido As Decimal
    Public pIPIDevolvido As Decimal
    Public vBCFCPSTRet As Decimal
    Public vFCPSTRet As Decimal
    Public vBCFCPST As Decimal
    Public vFCPST As Decimal
    ''' <summary>
    ''' pFCPST is a rate; the header Fatura has no matching field.
    ''' </summary>
    Public pFCPST As Decimal


    ' ------------------------------------------------------- Itens Relacionados a Reforma Tributária ----------------------------------------------

    ' Grupo IBSCBS
    Public IBSCBS_vBC As Decimal    ' Base de cálculo do IBS
    Public IBSCBS_CST As String ' CST (Código de Situação Tributária) do IBS
    Public IBSCBS_cClassTrib As String  ' Classificação Tributária do IBS

    ''' <summary>
    ''' UF group of the IBS. Its fields mirror the municipal group below one for one.
    ''' </summary>
    Public IBSUF_pIBSUF As Decimal  ' Percentual do IBS
    Public IBSUF_vIBSUF As Decimal  ' Valor do IBS
    Public IBSUF_pDif As Decimal    ' Percentual do diferimento do IBS
    Public IBSUF_vDif As Decimal    ' Valor do diferimento do IBS
    Public IBSUF_vDevTrib As Decimal    ' Valor do IBS de devolução
    Public IBSUF_pRedAliq As Decimal    ' Percentual da redução da alíquota do IBS
    Public IBSUF_pAliqEfet As Decimal   ' Percentual da alíquota efetiva do IBS


    ''' <summary>
    ''' Municipal group of the IBS, laid out in the same order as the UF group.
    ''' </summary>
    Public IBSMun_pIBSMun As Decimal    ' Percentual do IBS
    Public IBSMun_vIBSMun As Decimal    ' Valor do IBS
    Public IBSMun_pDif As Decimal   ' Percentual do diferimento do IBS
    Public IBSMun_vDif As Decimal   ' Valor do diferimento do IBS
    Public IBSMun_vDevTrib As Decimal   ' Valor do IBS de devolução
    Public IBSMun_pRedAliq As Decimal   ' Percentual da redução da alíquota do IBS
    Public IBSMun_pAliqEfet As Decimal  ' Percentual da alíquota efetiva do IBS

    ' Grupo CBS
    Public CBS_pCBS As Decimal  ' Percentual do CBS
    Public CBS_vCBS As Decimal  ' Valor do CBS
    Public CBS_pDif As Decimal  ' Percentual do diferimento do CBS
    Public CBS_vDif As Decimal  ' Valor do diferimento do CBS
    Public CBS_vDevTrib As Decimal  ' Valor do CBS de devolução
    Public CBS_pRedAliq As Decimal  ' Percentual da redução da alíquota do CBS
    Public CBS_pAliqEfet As Decimal ' Percentual da alíquota efetiva do CBS

    ' Grupo IBSCredPres
    Public IBSCredPres_cCredPres As Decimal ' Classificação do crédito presumido do IBS Estadual e Municipal
    Public IBSCredPres_pCredPres As Decimal ' Percentual do crédito presumido do IBS Estadual e Municipal
    Public IBSCredPres_vCredPres As Decimal ' Valor do crédito presumido do IBS Estadual e Municipal

    ' Grupo CBSCredPres
    Public CBSCredPres_cCredPres As Decimal ' Classificação do crédito presumido do CBS
    Public CBSCredPres_pCredPres As Decimal ' Percentual do crédito presumido do CBS
    Public CBSCredPres_vCredPres As Decimal ' Valor do crédito presumido do CBS

    ' Grupo TribRegular
    Public TribRegular_CSTRe As String   ' CST do regime regular
    Public TribRegular_cClassTribReg As String ' Classificação Tributária do regime regular
    Public TribRegular_pAliqEfetRegIBSUF As Decimal    ' Percentual da alíquota efetiva do regime regular do IBS de competência da UF
    Public TribRegular_vTribRegIBSUF As Decimal    ' Valor do Tributo do regime regular do IBS de competência da UF
    ''' <summary>
    ''' Municipal counterpart of the UF pair above: effective rate and value under the regular
    ''' regime.
    ''' </summary>
    Public TribRegular_pAliqEfetRegIBSMun As Decimal
    Public TribRegular_vTribRegIBSMun As Decimal
    Public TribRegular_pAliqEfetRegCBS As Decimal   ' Percentual da alíquota efetiva do regime regular de CBS
    ''' <summary>
    ''' Value under the regular regime for CBS, paired with the rate above.
    ''' </summary>
    Public TribRegular_vTribRegCBS As Decimal
End Class
End Namespace
