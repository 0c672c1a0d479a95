Namespace Pdv
Partial Public Class NFCe_Gerenciador
    Public Ws_TotalimpostoIBPT As Decimal = 0
    Public Ws_impostoIBPT As Decimal = 0
    Public FormaPagtoNFC As String = ""

    ''' <summary>
    ''' BLL and Model instances are declared in pairs, the BLL object beside a Model object or list
    ''' of the same entity; all are public instance fields, so every member of this partial class
    ''' can share them.
    ''' </summary>
    Public opedido As New BLL.Pedidos
    Public ListadePedidos As New List(Of Model.Pedidos)
    Public Oprodutos As New BLL.Produtos
    Public Produto As New Model.Produtos

    Public oFormaPagto As New BLL.FormaPagto
    Public FormaPagto As New Model.FormaPagto

    Public Ocliente As New BLL.Clientes
    Public Cliente As New Model.Clientes

    Public Oendereço As New BLL.Endereços
    Public Endereço As New Model.Endereços

    Public oEstados As New BLL.Estados
    Public Estado As New Model.Estados

    Public ORegras As New BLL.Regras
    Public Regras As New List(Of Model.Regras)

    Public oNatureza As New BLL.Natureza
    Public Natureza As New Model.Natureza

    Public OEmpresa As New BLL.Empresa
    Public Empresa As New Model.Empresa

    Public Ocaixa As New BLL.Caixa
    Public caixax As New List(Of Model.Caixa)

    Public oFatura As New BLL.Fatura
    Public Fatura As New Model.Fatura

    Public oListaItensNota As New BLL.ItensNota
    Public ListaItensNota As New List(Of Model.ItensNota)

    Public ODocumento As New BLL.documentos
    Public Documento As New Model.Documentos


    Public ws_lctoDesconto As New List(Of String)
    Public ws_descontoTroca As Decimal

    Public lançam As Integer

    Public BaseIcms As Decimal
    Public VrIcms As Decimal
    Public ws_TotalICMS As Decimal
    Public ws_TotalBaseICMS As Decimal

    Public ws_TotalPis As Decimal
    Public ws_TotalCofins As Decimal

    Public BasePISCofins As Decimal
    Public TotalBasePisCofins As Decimal
    Public VrPis As Decimal
    Public VrCofins As Decimal
    Public PercPis As Decimal
    Public PerCofins As Decimal

    Public NumeroDaNOta As Double

    'Reforma tributária
    Public pIBSUF As Decimal
    Public pIBSMun As Decimal
    Public pCBS As Decimal
    Public IBS_CST As String
    Public IBScClassTrib As String
    Public vBCIBSCBS As Decimal
    Public vIBS As Decimal
    Public vIBSUF As Decimal
    Public vIBSMun As Decimal
    Public vCBS As Decimal
    Public vBCItem As Decimal
    Public vIBSCBSTotal As Decimal
    Public vCBSTotal As Decimal
    Public vIBSUFTotal As Decimal
    Public vIBSMunTotal As Decimal
    Public vBCItens As Decimal

    ''' <summary>
    ''' Runs the whole job as soon as the form loads: it makes sure the output folders exist, clears
    ''' the IBPT totals, calls Gerar_NFCe for the current order number and ws_cpf, then closes
    ''' itself.
    ''' </summary>
    Private Sub NFCe_Gerenciador_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The empty Then branch means each folder is created only when it is missing; the PDF and
        ' NFE folders sit under App_Path().
        If IO.Directory.Exists(App_Path() & "\PDF") = True Then
        Else
            IO.Directory.CreateDirectory(App_Path() & "\PDF")
        End If

        If IO.Directory.Exists(App_Path() & "\NFE") = True Then
        Else
            IO.Directory.CreateDirectory(App_Path() & "\NFE")
        End If

        ' Zeroed before generation so Gerar_NFCe starts its IBPT sums from zero rather than from
        ' values left by earlier work on this instance.
        Ws_impostoIBPT = 0
        Ws_TotalimpostoIBPT = 0
        ' Gerar_NFCe runs synchronously inside Load, so Close is reached only after it returns or
        ' if it throws no exception.
        Gerar_NFCe(NúmeroDoPedido, ws_cpf)

        ' Closing from Load means the form never stays open for user interaction.
        Me.Close()

    End Sub


End Class
End Namespace
