Imports System.Data.OleDb
Namespace Pdv
''' <summary>
''' Globals shared by the CF-e SAT builders (classGeraVendaSAT, classGeraCancelamentoSAT,
''' cGeraXMLVenda_Manual) and the SAT print classes.
''' </summary>
Public Module ModuloSAT

    Public ConexaoSAT As OleDbConnection
    Public XML As String
    Public objLogFile As IO.StreamWriter
    Public PIPES() As String
    ' Pointer to the device's ANSI reply (Marshal.PtrToStringAnsi), and the status code of the
    ' fiscal printer calls.
    Public Retorno As IntPtr
    Public RetornoEx As String
    Public FuncaoSAT As classFuncoesSAT
    Public rnd As New Random
    Public NumeroSessaoAleatorio As Integer
    Public NumPedido As String
    Public numItem As Integer
    Public xmlVENDA As String
    Public xmlCANCEL As String

    Public SenhaSAT As String
    Public modoSAT As String
    Public Reimpressao As String = "N"
    Public CaminhoLogoMarca As String = ""
    Public DefaultPrintReport_SAT As String

    Public ErroXML As Boolean
    Public MsgErro As String = ""

    Public cCNPJCPF As String = ""
    Public cNomeCli As String = ""
    Public cEndereco As String = ""
    Public cNumero As String = ""
    Public cComplemento As String = ""
    Public cBairro As String = ""
    Public cMunicipio As String = ""
    Public cUF As String = ""

    Public PedidoTotais As Model_PedidoTotais
    Public ListaItensDoPedido As New List(Of Model_PedidoItens)
    Public ModelProdutos As Model_Produtos

    Public TotalPIS As Decimal
    Public TotalCOFINS As Decimal

End Module
End Namespace
