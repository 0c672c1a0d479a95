' Shared state that any code in the Pdv namespace can use without qualifying it: strings, two
' OleDb readers and a list. Only ImpressoraFiscal and NumPedArray get values here, so other code
' must assign the rest before reading them.
Imports System.Data.OleDb

Namespace Pdv
Module mVariaveis

    Public RetornoErro As String
    Public ImpCpfCnpj As String
    Public MyDrPedidos As OleDbDataReader
    Public MydrProdutos As OleDbDataReader
    Public ImpManual As String

    Public ws_totalimposto As String

    Public impPermissao As String
    Public impDesconto As String
    Public impProduto As String
    Public impQuantidade As String
    Public impValor As String
    Public impTipoQuantidade As String
    Public impCasasDecimais As String
    Public impTipoDesconto As String
    Public impCodProduto As String
    Public impDescriçãoProduto As String
    Public impCodBarras As String
    Public impICMS As String
    Public impDescontoPed As String
    Public impEstICMS As String
    Public impSitTrib As String
    Public impTributo As String
    Public impTributoST As String
    ''' <summary>
    ''' Read from CaixaModulo.Fu_le_Meuini once, when the module is first accessed; later changes
    ''' are seen only if it is assigned again.
    ''' </summary>
    Public ImpressoraFiscal As String = CaixaModulo.Fu_le_Meuini("Sistema", "ImpressoraFiscal", 10)

    ''' <summary>
    ''' Holds Object items, so readers must cast them.
    ''' </summary>
    Public NumPedArray As New ArrayList
End Module
End Namespace
