Namespace Pdv.Model
''' <summary>
''' Invoice header holding the tax totals, followed by the reform IBS and CBS totals. Decimals
''' default to zero and Dates to January 1 of year 1.
''' </summary>
Public Class Fatura
    Public CodigoCliente As Integer
    ''' <summary>
    ''' Número and Controle are Strings, so leading zeros are kept.
    ''' </summary>
    Public Número As String
    Public Controle As String
    Public Emissão As Date
    Public Saída As Date
    ''' <summary>
    ''' CodigoCliente and Cliente are separate fields; setting one does not fill the other.
    ''' </summary>
    Public Cliente As Integer
    Public Transportadora As Integer
    Public Estado As String
    Public Natureza As String
    Public Quantidade As Decimal
    Public BaseIcms As Decimal
    Public ValorIcms As Decimal
    Public BaseSubst As Decimal
    Public IcmSubst As Decimal
    Public TotalProdutos As Decimal
    Public Frete As Decimal
    Public Seguro As Decimal
    Public Despesa As Decimal
    Public BaseIpi As Decimal
    Public ValorIpi As Decimal
    Public IcmsIsento As Decimal
    Public IcmsOutras As Decimal
    Public IpiIsento As Decimal
    Public IpiOutras As Decimal
    ''' <summary>
    ''' TotalNota is a stored field. Nothing here keeps it in step with the component totals above.
    ''' </summary>
    Public TotalNota As Decimal
    Public Obs As String
    Public flag As String
    Public Pedido As Integer
    Public vendedor As Integer
    Public Endereço As String
    Public Bairro As String
    Public Cidade As String
    Public Cep As String
    Public Fone As String
    Public QteVolume As String
    Public valiss As Decimal
    Public valir As Decimal
    Public Serviços As String
    Public ValServiço As Decimal
    Public tipo As String
    Public Desconto As Decimal
    Public EspécieVolume As String
    Public MarcaVolume As String
    Public NúmeroVolume As String
    Public PesoBruto As String
    Public TipoFrete As String
    Public TranspPlaca As String
    Public TranspUf As String
    Public TotalPis As Decimal
    Public TotalCofins As Decimal
    Public IcmsSubstTrib As Decimal
    Public Condição As Integer
    Public FormaPagto As Integer
    Public vTotTrib As Decimal
    ''' <summary>
    ''' Chave, Recibo, Status, Motivo and Protocolo are Strings and stay Nothing until assigned.
    ''' </summary>
    Public Chave As String
    Public Recibo As String
    Public Status As String
    Public Motivo As String
    Public Protocolo As String
    ''' <summary>
    ''' ConsumidorFinal and CompradorPresente default to False.
    ''' </summary>
    Public ConsumidorFinal As Boolean
    Public CompradorPresente As Boolean
    Public Sinal As Decimal
    Public Saldo As Decimal
    Public DifIcms As Decimal
    ''' <summary>
    ''' The vBCUFDest through vICMSUFRemet group repeats, per invoice, the same-named fields on each
    ''' ItensNota line.
    ''' </summary>
    Public vBCUFDest As Decimal
    Public pFCPUFDest As Decimal
    Public pICMSInter As Decimal
    Public pDifAliqICMS As Decimal
    Public pICMSInterPart As Decimal
    Public vFCPUFDest As Decimal
    Public vICMSTotalUFDest As Decimal
    Public vICMSUFDest As Decimal
    Public vICMSUFRemet As Decimal
    ''' <summary>
    ''' PesoLiquido is a Decimal while PesoBruto is a String, so the two weights need conversion
    ''' before they can be compared.
    ''' </summary>
    Public PesoLiquido As Decimal
    Public Finalidade As String
    Public Modelo As String
    Public FormaDePagamento As String
    Public vIPIDevolvido As Decimal
    Public OrdemCompra As String
    Public vBCFCPSTRet As Decimal
    Public vFCPSTRet As Decimal
    Public vBCFCPST As Decimal
    Public vFCPST As Decimal
    Public GNRE As String
    ''' <summary>
    ''' DataPagto stays at Date's default until a payment is recorded.
    ''' </summary>
    Public DataPagto As Date
    Public ValorPago As Decimal
    Public DocumentoPago As String
    Public IntermediadorCNPJ As String
    Public Credenciadora As String
    Public Autorização As String


    ' ------------------ Colunas Referentes a Reforma Tributária --------------------------

    Public IBSCBS_vNFTot As Decimal
    ''' <summary>
    ''' IS total; with vNFTot and vBCIBSCBS it opens the reform totals group.
    ''' </summary>
    Public IBSCBS_ISTot_vIS As Decimal
    ''' <summary>
    ''' Base shared by the IBS and CBS totals below.
    ''' </summary>
    Public IBSCBS_vBCIBSCBS As Decimal

    ' ------------------------------------------ IBS -----------------------------------------

    ' Grupo IBS
    Public IBS_vIBS As Decimal  ' Valor do IBS
    Public IBS_vCredPres As Decimal ' Valor do crédito presumido do IBS
    Public IBS_vCredPresCondSus As Decimal  ' Valor com base no crédito presumido condicionado suspenso do IBS

    ' Grupo UF
    Public IBSUFTot_vDif As Decimal ' Valor da diferença do IBS UF
    Public IBSUFTot_vDevTrib As Decimal ' Valor do IBS de devolução da UF
    Public IBSUFTot_vIBSUF As Decimal   ' Valor do total do IBS da UF

    ' Grupo Municipio
    Public IBSMunTot_vDif As Decimal    ' Valor da diferença do IBS Município
    Public IBSMunTot_vDevTrib As Decimal    ' Valor do IBS de devolução do Município
    Public IBSMunTot_vIBSMun As Decimal ' Valor total do IBS do Município

    ' ------------------------------------------- CBS ----------------------------------------

    ' Grupo CBS
    Public CBSTot_vDif As Decimal   ' Valor da diferença do CBS
    Public CBSTot_vDevTrib As Decimal   ' Valor do CBS de devolução
    Public CBSTot_vCBS As Decimal   ' Valor total do CBS
    Public CBSTot_vCredPres As Decimal  ' Valor total do crédito presumido do CBS

End Class
End Namespace
