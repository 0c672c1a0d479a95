Imports System.Windows.Forms
Imports Pdv

' Closes the message boxes the program shows on the way (a MsgBox under a test run waits forever) and keeps their texts;
' also the dialogs of the types named (an e-mail screen, a print preview).
Friend Class Avisos
    Implements IDisposable
    Public ReadOnly Textos As New List(Of String)
    Private ReadOnly Relógio As New Timer With {.Interval = 200}

    Sub New(ParamArray dialogos() As String)
        AddHandler Relógio.Tick, Sub()
                                     For Each Caixa In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name.Contains("MessageBox") OrElse dialogos.Contains(f.GetType().Name)).ToList()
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

' VB-19: the Caixa program receives an order (TelaRecebimento -> cGerenciamento_de_Pagamento) and, with the SAT
' on, classGeraVendaSAT sends its CF-e to the SAT device (stubs/SAT).
Public Class CaixaSATTests
    Shared Sub New()
        AbrirBancos()
        If CInt(Executar(ConnectionStringNFe, "select count(*) from SitTributaria where natureza = 'SAT' and sitTributaria = '0102'")) = 0 Then
            Executar(ConnectionStringNFe, "insert into SitTributaria (codigoNFE, estado, sitTributaria, sitTributariaNfe, cfop, natureza, pessoa, pis, cofins, compoeTotal, permiteIcms, operacaoPropria, regime, tipoPis, tipoCofins, sitTribIpi) values (1, 'SP', '0102', '102', '5102', 'SAT', 'F', '0', '0', 'S', 0, 0, '1', '49', '49', '')")
        End If
    End Sub

    ' An order of 2 x 12,50 and 1 x 5,75 as the sale screen leaves it, not yet received; returns its number.
    Friend Shared Function NovoPedido(Optional cliente As Integer = 0) As String
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Dim número = CStr(New Random().Next(100000, 999999))
        For Each p In {("C", 12.5D, 2D), ("L", 5.75D, 1D)}
            Executar(ConnectionString, "insert into produtos (estoque_codigo, estoque_referência, estoque_descrição, estoque_tabela, saídas, estoque_anterior, entradas, NCM, SitTributária, estoque_unidade) values (?, ?, ?, ?, 0, 10, 0, '09012100', '0102', 'UN')", p.Item1 & número, p.Item1 & número, "PRODUTO " & p.Item1, p.Item2)
            Executar(ConnectionString, "insert into pedidos (número, lançamento, produto, descrição, qte, valor, desconto, data, cliente) values (?, ?, ?, ?, ?, ?, 0, ?, ?)", CInt(número), If(p.Item1 = "C", 1, 2), p.Item1 & número, "PRODUTO " & p.Item1, p.Item3, p.Item2, Today, cliente)
        Next
        ws_codcli = cliente
        Call New FrmPrincipal().GravarHeaderDoPedido(número)
        ws_codcli = 0
        Return número
    End Function

    ' The SAT on (estoque.ini [SAT]), in homologation, with the extract printed without asking.
    Private Shared Sub LigarSAT(senhaSAT As String)
        SATEcfAtivo = "S" : ImpressaoAutoSAT = "S" : PerguntarImprimirCFe = "N" : VisualizaCupomSAT = ""
        modoSAT = "Homologacao" : ModuloSAT.SenhaSAT = senhaSAT : FuncaoSAT = New classFuncoesSAT_BemaSAT
    End Sub

    ' F10 of the Caixa: 50,00 in cash for the 30,75 of the order, confirmed with the SAT on (estoque.ini [SAT]).
    Private Shared Sub Receber(número As String, senhaSAT As String)
        LigarSAT(senhaSAT) : BaixaEstoqueCaixa = "S"
        ValorTotalPedidoTelaRecebimento = 30.75
        Using New Avisos
            Dim tela = CType(Padrão("TelaRecebimento"), TelaRecebimento)
            tela.Show()
            Executar(ConnectionString, "update formapagto set Valor = 50 where Tipo = 'DIN'")
            tela.GridPagamento()
            Call New cGerenciamento_de_Pagamento().ReceberPedidos(New List(Of String) From {número})
            tela.Close()
            SATEcfAtivo = ""
        End Using
    End Sub

    <Fact>
    Public Sub PedidoRecebidoNoCaixaTemCFe()
        Dim número = NovoPedido()
        Receber(número, "12345678")
        Assert.Equal("0", CStr(Executar(ConnectionStringSAT, "select Flag from PedidosSAT where Pedido = ?", CInt(número))))
        Assert.Matches("^\d{44}$", CStr(Executar(ConnectionStringSAT, "select Chave from PedidosSAT where Pedido = ?", CInt(número))))
        ' The change (19,25) comes off the cash, and the stock goes out.
        Assert.Equal(30.75D, CDec(Executar(ConnectionString, "select Valor from caixa where documento = ?", número)))
        Assert.Equal(2.0, CDbl(Executar(ConnectionString, "select saídas from produtos where estoque_codigo = ?", "C" & número)))
    End Sub

    ' A wrong SAT activation code: the device refuses the sale and PedidosSAT keeps it as rejected (Flag 1).
    <Fact>
    Public Sub SenhaSATErradaÉRejeitada()
        Dim número = NovoPedido()
        Receber(número, "123")
        Assert.Equal("1", CStr(Executar(ConnectionStringSAT, "select Flag from PedidosSAT where Pedido = ?", CInt(número))))
        Assert.Contains("ativa", CStr(Executar(ConnectionStringSAT, "select Motivo from PedidosSAT where Pedido = ?", CInt(número))))
    End Sub
    ' VB-21, the CF-e button on two received orders of one customer: one CF-e holds the items of both.
    <Fact>
    Public Sub DoisPedidosDoClienteNumCFe()
        Dim cliente = New Random().Next(100000, 999999)
        Executar(ConnectionString, "insert into clientes (codigoCliente, RazaoSocial, Pessoa) values (?, 'JOSE', 'F')", cliente)
        If CInt(Executar(ConnectionString, "select count(*) from vendedores where código = 1")) = 0 Then Executar(ConnectionString, "insert into vendedores (código, nome) values (1, 'ANA')")
        Dim números = {NovoPedido(cliente), NovoPedido(cliente)}
        For Each n In números
            ' As the back office registers them, and as receiving leaves the order.
            Executar(ConnectionString, "update produtos set cfop = '5102' where estoque_codigo in (?, ?)", "C" & n, "L" & n)
            Executar(ConnectionString, "update pedidos set status = '1', vendedor = 1 where número = ?", CInt(n))
            Executar(ConnectionString, "insert into caixa (lançamento, data, dc, recebimento, valor, documento, pedidos) select 1, ?, 'C', DescriçãoPagto, 30.75, ?, ? from formapagto where Tipo = 'DIN'", Today, n, n)
        Next
        LigarSAT("12345678")
        Dim tela = CType(Padrão("Caixa"), Caixa)
        Dim h = tela.Handle
        tela.Baixados()
        For Each linha As DataGridViewRow In tela.DataGridView1.Rows
            linha.Selected = números.Contains(CStr(linha.Cells(0).Value))
        Next
        Using New Avisos
            tela.Impressao_Manual_Cupom_Fiscal()
        End Using
        SATEcfAtivo = ""
        Assert.Equal(61.5, CDbl(Executar(ConnectionStringSAT, "select Valor from PedidosSAT where Pedido in (?, ?) and Flag = '0'", CInt(números(0)), CInt(números(1)))))
    End Sub
End Class
