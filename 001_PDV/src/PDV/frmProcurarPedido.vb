' Holds part of a Windows Forms form that pairs Pdv.BLL objects with Pdv.Model lists or single
' Pdv.Model instances, alongside scalar Decimal, String, Double and Boolean fields for the form's
' other code. All field initializers run when an instance is created, before the constructor body
' calls InitializeComponent. Dispose releases the components container and then always hands off
' to the base form.
Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmProcurarPedido
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in the class bind to these menu items' events.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConsultasNFCeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LimparDadosDaNFCeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Each BLL and model field here is created with the form, so none is Nothing when the
    ''' constructor runs; Opedidos and Olistapedidos are separate instances.
    ''' </summary>
    Private Opedidos As New Pdv.BLL.Pedidos()
    Private ListadePedidos As New System.Collections.Generic.List(Of Pdv.Model.Pedidos)()
    Private Olistapedidos As New Pdv.BLL.Pedidos()
    Private ListaPedido As New System.Collections.Generic.List(Of Pdv.Model.Pedidos)()
    Private OlistaRecebimentos As New Pdv.BLL.Recebimento()
    Private ListaRecebimentos As New System.Collections.Generic.List(Of Pdv.Model.Recebimento)()
    Private oVendas As New Pdv.BLL.Vendas()
    Private ListaVendas As New System.Collections.Generic.List(Of Pdv.Model.Vendas)()
    Private oCreditos As New Pdv.BLL.Creditos()
    Private Creditos As New Pdv.Model.Creditos()
    Private OProdutos As New Pdv.BLL.Produtos()
    Private Produtos As New Pdv.Model.Produtos()
    ''' <summary>
    ''' Public, so code outside the form can read or replace these fields directly.
    ''' </summary>
    Public OCaixa As New Pdv.BLL.Caixa()
    Public ListaCaixa As New System.Collections.Generic.List(Of Pdv.Model.Caixa)()
    Public Caixax As New System.Collections.Generic.List(Of Pdv.Model.Caixa)()
    Private oempresa As New Pdv.BLL.Empresa()
    Private Empresa As New Pdv.Model.Empresa()
    Private oMaquinas As New Pdv.BLL.documentos()
    Private Maquinas As New Pdv.Model.Documentos()
    Private oListaVendedores As New Pdv.BLL.vendedores()
    Private ListaVendedores As New System.Collections.Generic.List(Of Pdv.Model.Vendedores)()
    Private oVendedores As New Pdv.BLL.vendedores()
    Private Vendedores As New Pdv.Model.Vendedores()
    Private CodOrçamento As String
    Private FiltroCliente As String
    Private ClassifiPedido As String
    Private AgrupaRetira As Decimal
    Private SaldoInicial As Decimal
    Private ws_sangria As Decimal
    Private ListaMaquinas As New System.Collections.Generic.List(Of String)()
    Private MaqCielo As Decimal
    Private MaqStone As Decimal
    Private ws_comissão As Decimal
    Private ws_totalComissão As Decimal
    Private Recebiveis As Decimal
    Private Fechamento As Decimal
    Private SaldoEmcaixa As Decimal
    Private ValorRetira As Decimal
    Private NúmeroEstorno As Double
    ''' <summary>
    ''' The only String field given an initial value; CodOrçamento, FiltroCliente, ClassifiPedido
    ''' and txtEmail start as Nothing.
    ''' </summary>
    Private ws_vendedor As String = ""
    Private SaldoAnterior As Decimal
    Private ValorTotalDoPedido As Decimal
    Private SaldoAtualizado As Decimal
    Private txtEmail As String
    Private NFCe_Lote As Boolean

    ''' <summary>
    ''' Auto-property with no initializer, so it starts as Nothing, unlike the list fields above.
    ''' </summary>
    Private Property Pedidos As System.Collections.Generic.List(Of Pdv.Model.Pedidos)

    ''' <summary>
    ''' Field initializers have already run by the time InitializeComponent is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if components.Dispose throws.
        Try
            ' Skipped when disposing is False or when no components container was ever assigned.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
End Namespace
