' Declares the designer half of a Windows Forms form: its text boxes, buttons and labels, plus
' public business-layer objects, model instances and lists, decimal tax totals and two thread
' slots that other code reads and sets. The constructor runs InitializeComponent so the controls
' exist before any event handler touches them. Dispose releases the component container first and
' then always hands off to the base form.
Imports Pdv.DAL
Imports System.Threading

Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmRecebimento
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handler methods bind to these controls through Handles clauses; each field
    ''' stays Nothing until InitializeComponent assigns it.
    ''' </summary>
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents text6 As System.Windows.Forms.TextBox
    Friend WithEvents TxtDinheiro As System.Windows.Forms.TextBox
    Friend WithEvents TxtCheque As System.Windows.Forms.TextBox
    Friend WithEvents TxtCartãoDebito As System.Windows.Forms.TextBox
    Friend WithEvents TxtCartãoCrédito As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TxtOutros As System.Windows.Forms.TextBox
    Friend WithEvents txtTroco As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TxtRecebido As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TxtTotal As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblValorStatus As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label

    ''' <summary>
    ''' Each business-layer object is paired with a model instance or a list of models, and all are
    ''' created as field initializers, so they exist before the constructor body runs and are public
    ''' so callers can fill them before showing the form.
    ''' </summary>
    Public opedido As New BLL.Pedidos
    Public ListadePedidos As New List(Of Model.Pedidos)
    Public Oprodutos As New BLL.Produtos
    Public Produto As New Model.Produtos
    Public Ocliente As New BLL.Clientes
    Public Cliente As New Model.Clientes
    Public Oendereço As New BLL.Endereços
    Public Endereço As New Model.Endereços
    Public ORegras As New BLL.Regras
    Public Regras As New List(Of Model.Regras)
    Public OEmpresa As New BLL.Empresa
    Public Empresa As New Model.Empresa
    Public Ocaixa As New BLL.Caixa
    Public caixax As New List(Of Model.Caixa)
    Public ODocumento As New BLL.documentos
    Public Documento As New Model.Documentos
    Public oMatériaPrima As New BLL.MatériaPrima
    Public ListaMatériaPrima As New List(Of Model.MatériaPrima)
    Private retorno As Integer
    Public Retira As New List(Of Model.Retira)
    Public ORetira As New BLL.Retira
    ''' <summary>
    ''' These decimal accumulators start at zero and hold nothing until other code assigns or adds
    ''' to them.
    ''' </summary>
    Public ws_imposto As Decimal
    Public ws_TotalImposto As Decimal
    Public ws_TotalICMS As Decimal
    Public ws_lctoDesconto As New List(Of String)
    Public codDocumento As Integer
    Public ws_descontoTroca As Decimal

    'base de ICMS
    Public BaseIcms As Decimal
    ' base de PIS
    Public BasePis As Decimal
    ' Valor do ICMS ja com base 
    Public VrIcms As Decimal
    ' Valor da Pis ja com base
    Public VrPis As Decimal
    'VALOR DA cofins já com base
    Public VrCofins As Decimal

    ''' <summary>
    ''' Both thread fields start as Nothing, so code that joins or checks them must test for Nothing
    ''' first.
    ''' </summary>
    Public Thread As System.Threading.Thread
    Public Thread2 As System.Threading.Thread

    ''' <summary>
    ''' Field initializers above have already run when this body starts, so InitializeComponent can
    ''' rely on them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees the base form is disposed even if disposing the components
        ' throws.
        Try
            ' Managed components are released only on an explicit Dispose call; on the finalizer
            ' path disposing is False and they are skipped.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
End Namespace
