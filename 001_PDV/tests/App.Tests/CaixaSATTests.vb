Imports System.Windows.Forms
Imports Pdv

' Closes the message boxes the program shows on the way (a MsgBox under a test run waits forever) and keeps their texts;
' also the dialogs of the types named (an e-mail screen, a print preview); with Espera, only those still open after
' that many ticks of 200 ms.
Friend Class Avisos
    Implements IDisposable
    Public ReadOnly Textos As New List(Of String)
    Private ReadOnly Relógio As New Timer With {.Interval = 200}
    Private ReadOnly Vistas As New Dictionary(Of Form, Integer)

    Public Espera As Integer = 1

    Sub New(ParamArray dialogos() As String)
        AddHandler Relógio.Tick, Sub()
                                     For Each Caixa In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name.Contains("MessageBox") OrElse dialogos.Contains(f.GetType().Name)).ToList()
                                         Vistas(Caixa) = If(Vistas.ContainsKey(Caixa), Vistas(Caixa), 0) + 1
                                         If Vistas(Caixa) < Espera Then Continue For
                                         Dim Texto = Caixa.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                         Textos.Add(CStr(Texto?.GetValue(Caixa)))
                                         Caixa.Close()
                                     Next
                                 End Sub
        Relógio.Start()
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Relógio.Dispose()
    End Sub
End Class

' On a test class: each of its tests runs under Avisos that closes a box left open for 2 s, one that no step of the
' test answers (as a wrong result brings), so the test fails instead of waiting.
Friend Class SobAvisos
    Inherits Xunit.Sdk.BeforeAfterTestAttribute
    Private Janelas As Avisos

    Public Overrides Sub Before(Teste As Reflection.MethodInfo)
        Janelas = New Avisos With {.Espera = 10}
    End Sub

    Public Overrides Sub After(Teste As Reflection.MethodInfo)
        Janelas.Dispose()
    End Sub
End Class

' The Caixa program receives an order (TelaRecebimento -> cGerenciamento_de_Pagamento) and, with the SAT
' on, classGeraVendaSAT sends its CF-e to the SAT device (stubs/SAT).
<SobAvisos>
Public Class CaixaSATTests
    Shared Sub New()
        AbrirBancos()
        If CInt(Executar(ConnectionStringNFe, "select count(*) from SitTributaria where natureza = 'SAT' and sitTributaria = '0102'")) = 0 Then
            Executar(ConnectionStringNFe, "insert into SitTributaria (codigoNFE, estado, sitTributaria, sitTributariaNfe, cfop, natureza, pessoa, pis, cofins, compoeTotal, permiteIcms, operacaoPropria, regime, tipoPis, tipoCofins, sitTribIpi) values (1, 'SP', '0102', '102', '5102', 'SAT', 'F', '0', '0', 'S', 0, 0, '1', '49', '49', '')")
        End If
    End Sub

    ' An order of 2 x 12,50 and 1 x 5,75 as the sale screen leaves it, not yet received; returns its number.
    ' Its products carry the CFOP the back office registers (the CF-e of several orders reads it).
    Friend Shared Function NovoPedido(Optional cliente As Integer = 0) As String
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Dim número = CStr(New Random().Next(100000, 999999))
        For Each p In {("C", 12.5D, 2D), ("L", 5.75D, 1D)}
            Executar(ConnectionString, "insert into produtos (estoque_codigo, estoque_referência, estoque_descrição, estoque_tabela, saídas, estoque_anterior, entradas, NCM, SitTributária, estoque_unidade, cfop) values (?, ?, ?, ?, 0, 10, 0, '09012100', '0102', 'UN', '5102')", p.Item1 & número, p.Item1 & número, "PRODUTO " & p.Item1, p.Item2)
            Executar(ConnectionString, "insert into pedidos (número, lançamento, produto, descrição, qte, valor, desconto, data, cliente) values (?, ?, ?, ?, ?, ?, 0, ?, ?)", CInt(número), If(p.Item1 = "C", 1, 2), p.Item1 & número, "PRODUTO " & p.Item1, p.Item3, p.Item2, Today, cliente)
        Next
        ws_codcli = cliente : CodVendedor = 0
        Call New FrmPrincipal().GravarHeaderDoPedido(número)
        ws_codcli = 0
        Return número
    End Function

    ' The SAT on (estoque.ini [SAT]), in homologation, with the extract printed without asking.
    Private Shared Sub LigarSAT(senhaSAT As String)
        SATEcfAtivo = "S" : ImpressaoAutoSAT = "S" : PerguntarImprimirCFe = "N" : VisualizaCupomSAT = ""
        modoSAT = "Homologacao" : ModuloSAT.SenhaSAT = senhaSAT : FuncaoSAT = New classFuncoesSAT_BemaSAT
    End Sub

    ' F10 of the Caixa: 50,00 in cash for each order of 30,75, confirmed with the SAT on (estoque.ini [SAT]).
    Private Shared Sub Receber(senhaSAT As String, ParamArray números() As String)
        LigarSAT(senhaSAT) : BaixaEstoqueCaixa = "S"
        ValorTotalPedidoTelaRecebimento = 30.75 * números.Length
        Using New Avisos
            Dim tela = CType(Padrão("TelaRecebimento"), TelaRecebimento)
            tela.Show()
            Executar(ConnectionString, "update formapagto set Valor = ? where Tipo = 'DIN'", 50 * números.Length)
            tela.GridPagamento()
            Call New cGerenciamento_de_Pagamento().ReceberPedidos(números.ToList())
            tela.Close()
            SATEcfAtivo = ""
        End Using
    End Sub

    <Fact>
    Public Sub PedidoRecebidoNoCaixaTemCFe()
        Dim número = NovoPedido()
        Receber("12345678", número)
        Assert.Equal("0", CStr(Executar(ConnectionStringSAT, "select Flag from PedidosSAT where Pedido = ?", CInt(número))))
        Assert.Matches("^\d{44}$", CStr(Executar(ConnectionStringSAT, "select Chave from PedidosSAT where Pedido = ?", CInt(número))))
        ' The change (19,25) comes off the cash, and the stock goes out.
        Assert.Equal(30.75D, CDec(Executar(ConnectionString, "select Valor from caixa where documento = ?", número)))
        Assert.Equal(2.0, CDbl(Executar(ConnectionString, "select saídas from produtos where estoque_codigo = ?", "C" & número)))
        ' "2° V Cupom" on it in Baixados: its second copy is printed whole (header and 2 items, then its cash rows, as
        ' [PDV]ListaTroco=S lists them), with the company the Caixa's Load reads.
        CType(Padrão("FrmPrincipal"), FrmPrincipal).Empresas = OEmpresa.ConsultarEmpresaPorCódigo("1")
        Dim tela = CType(Padrão("Caixa"), Caixa)
        Dim h = tela.Handle
        tela.Baixados()
        tela.DataGridView1.CurrentCell = tela.DataGridView1.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = número).Cells(0)
        ponteiro = 0
        Using janelas As New Avisos
            Clique(tela.cmdSegundaVia)
            Assert.Empty(janelas.Textos)
        End Using
        Assert.Equal(número, NúmeroDoPedido)
        Assert.Equal(3, ponteiro)
    End Sub

    ' A wrong SAT activation code: the device refuses the sale and PedidosSAT keeps it as rejected (Flag 1).
    <Fact>
    Public Sub SenhaSATErradaÉRejeitada()
        Dim número = NovoPedido()
        Receber("123", número)
        Assert.Equal("1", CStr(Executar(ConnectionStringSAT, "select Flag from PedidosSAT where Pedido = ?", CInt(número))))
        Assert.Contains("ativa", CStr(Executar(ConnectionStringSAT, "select Motivo from PedidosSAT where Pedido = ?", CInt(número))))
    End Sub
    ' F10 on two orders at once: one CF-e covers what was paid for both (61,50), not the last order alone.
    <Fact>
    Public Sub DoisPedidosRecebidosNumCFe()
        Dim números = {NovoPedido(), NovoPedido()}
        Receber("12345678", números)
        Assert.Equal(61.5, CDbl(Executar(ConnectionStringSAT, "select Valor from PedidosSAT where Pedido in (?, ?) and Flag = '0'", CInt(números(0)), CInt(números(1)))))
    End Sub

    ' The CF-e button on two received orders of one customer: one CF-e holds the items of both, and its
    ' extract, printed, lists them (it warns of each item it prints with no tax catalogued). An item's own
    ' discount (1,00) comes off its total once.
    <Fact>
    Public Sub DoisPedidosDoClienteNumCFe()
        Dim cliente = New Random().Next(100000, 999999)
        Executar(ConnectionString, "insert into clientes (codigoCliente, RazaoSocial, Pessoa) values (?, 'JOSE', 'F')", cliente)
        Dim números = {NovoPedido(cliente), NovoPedido(cliente)}
        ' A description with "&" goes into the CF-e as text.
        Executar(ConnectionString, "update produtos set estoque_descrição = 'SUCO & CIA' where estoque_codigo = ?", "C" & números(0))
        Executar(ConnectionString, "update pedidos set desconto = 1 where número = ? and produto = ?", CInt(números(1)), "L" & números(1))
        For Each n In números
            ' As receiving leaves the order (with the seller 0 of the shipped ResponsavelPedido=N).
            Executar(ConnectionString, "update pedidos set status = '1' where número = ?", CInt(n))
            Executar(ConnectionString, "insert into caixa (lançamento, data, dc, recebimento, valor, documento, pedidos) select 1, ?, 'C', DescriçãoPagto, 30.75, ?, ? from formapagto where Tipo = 'DIN'", Today, n, n)
        Next
        LigarSAT("12345678") : VisualizaCupomSAT = "N"
        Dim tela = CType(Padrão("Caixa"), Caixa)
        Dim h = tela.Handle
        tela.Baixados()
        ' Clicked as a user does: the current row is one of them (the list holds other tests' orders too).
        Dim linhas = tela.DataGridView1.Rows.Cast(Of DataGridViewRow).Where(Function(r) números.Contains(CStr(r.Cells(0).Value))).ToList()
        tela.DataGridView1.CurrentCell = linhas(0).Cells(0)
        linhas.ForEach(Sub(r) r.Selected = True)
        Dim avisos As List(Of String)
        Using janelas As New Avisos
            tela.Impressao_Manual_Cupom_Fiscal()
            avisos = janelas.Textos
        End Using
        SATEcfAtivo = "" : VisualizaCupomSAT = ""
        Assert.All(números, Sub(n) Assert.Contains(avisos, Function(a) a IsNot Nothing AndAlso a.Contains("Produto C" & n & " ")))
        Assert.Equal(60.5, CDbl(Executar(ConnectionStringSAT, "select Valor from PedidosSAT where Pedido in (?, ?) and Flag = '0'", CInt(números(0)), CInt(números(1)))))
    End Sub
End Class
