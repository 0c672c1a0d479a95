Imports System.IO
Imports System.Windows.Forms
Imports Pdv

' Fiscal documents through ACBrMonitor (stubs/ACBrMonitor, built beside the program and started by
' Verificar_ACBR as at the PDV's start): the NFC-e of NFCe_Gerenciador, the CF-e SAT of FrmRecebimento.
<SobAvisos>
Public Class ACBrMonitorTests
    Shared Sub New()
        AbrirBancos()
        Dim programa = AppDomain.CurrentDomain.BaseDirectory.Replace(Path.Combine("tests", "App.Tests"), "src")
        EscreveIni("NotaFiscal", "PathAcBrNfeMonitor", Path.Combine(programa, "ACBrMonitor"))
        EscreveIni("PDV", "UtilizarNFCe", "S")
        ' Company, tax rule, state and the consumer's address an NFC-e needs.
        Executar(ConnectionStringEmpresa, "update empresa set cgc = ?, IEstadual = ?, Endereço = ?, Numero = ?, Bairro = ?, Cidade = ?, Estado = ?, Cep = ?, Ibge = ?, Regime = ? where código = ?",
                 "11222333000181", "111222333444", "RUA A", "10", "CENTRO", "SAO PAULO", "SP", "01001000", "3550308", "1", 1)
        Executar(ConnectionStringNFe, "delete from SitTributaria where natureza = ? and sitTributaria = ?", "SAT", "0102")
        Executar(ConnectionStringNFe, "insert into SitTributaria (codigoNFE, estado, sitTributaria, sitTributariaNfe, cfop, natureza, pessoa, pis, cofins, compoeTotal, permiteIcms, operacaoPropria, regime, tipoPis, tipoCofins, sitTribIpi) values (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                 1, "SP", "0102", "102", "5102", "SAT", "F", "0", "0", "S", False, False, "1", "49", "49", "")
        If Executar(ConnectionString, "select count(*) from Estados where Sigla = ?", "SP") = 0 Then
            Executar(ConnectionString, "insert into Estados (Sigla, Estado, Icms, AliqInterna, FCP, IEST, SitTributária) values (?, ?, ?, ?, ?, ?, ?)", "SP", "SAO PAULO", 18, 18, 0, "", "000")
        End If
        If Executar(ConnectionString, "select count(*) from Enderecos where CodCli = ?", 0) = 0 Then
            Executar(ConnectionString, "insert into Enderecos (CodCli, Codigo, Rua, Numero, Bairro, Cidade, CEP, Estado, CodMunicípio) values (?, ?, ?, ?, ?, ?, ?, ?, ?)", 0, 1, "RUA B", "1", "CENTRO", "SAO PAULO", "01001000", "SP", "3550308")
        End If
        CódigoDaEmpresa = "1"
        Using New Avisos
            Verificar_ACBR()
        End Using
    End Sub

    ' An order of 2 x 12,50 and 1 x 4,90 for the consumer, paid 29,90 in cash; returns its number.
    Private Shared Function NovoPedido() As String
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        Dim número = CStr(New Random().Next(100000, 999999))
        For Each p In {("A", 12.5, 2), ("B", 4.9, 1)}
            Executar(ConnectionString, "insert into produtos (estoque_codigo, estoque_referência, estoque_descrição, estoque_tabela, saídas, NCM, SitTributária, estoque_unidade) values (?, ?, ?, ?, ?, ?, ?, ?)", p.Item1 & número, p.Item1 & número, "PRODUTO " & p.Item1, p.Item2, 0, "09012100", "0102", "UN")
            Executar(ConnectionString, "insert into pedidos (número, lançamento, produto, descrição, qte, valor, data, cliente) values (?, ?, ?, ?, ?, ?, ?, ?)", CInt(número), If(p.Item1 = "A", 1, 2), p.Item1 & número, "PRODUTO " & p.Item1, p.Item3, p.Item2, Today, 0)
        Next
        Call New FrmPrincipal().GravarHeaderDoPedido(número)
        Executar(ConnectionString, "insert into caixa (documento, Recebimento, Valor, data) values (?, ?, ?, ?)", número, "Dinheiro", 29.9D, Today)
        Return número
    End Function

    ' NFCe_Gerenciador as the program opens it: its Load emits the order's NFC-e and closes the form.
    Friend Shared Sub MostrarGerenciador()
        Using tela As New NFCe_Gerenciador
            Try
                tela.ShowDialog()
            Catch ex As ObjectDisposedException
                ' Mono's ShowDialog meets the form its Load has already closed.
            End Try
        End Using
    End Sub

    ' The order gets an authorised NFC-e: key and protocol in fatura and pedidos, DANFE PDF kept.
    <Fact>
    Public Sub PedidoRecebeNFCeAutorizada()
        Dim número = NovoPedido()
        ' An earlier NFC-e with a number of its own, so the new key is one the monitor has not authorised yet.
        Executar(ConnectionString, "insert into fatura (Natureza, Número) values (?, ?)", "NFC-e", New Random().Next(100000, 899999).ToString("00000000"))
        Dim erro As Exception = Nothing
        ' An error in the form's Load (where the emission runs) would leave the dialog open.
        Dim falha As Threading.ThreadExceptionEventHandler = Sub(o, e)
                                                                  erro = e.Exception
                                                                  Application.OpenForms.Cast(Of Form).ToList().ForEach(Sub(f) f.Close())
                                                              End Sub
        AddHandler Application.ThreadException, falha
        ' As the order explorer leaves them before the emission: no CPF typed, not from its grid.
        NúmeroDoPedido = número : ws_cpf = "" : TipoEmissaoSAT = ""
        MostrarGerenciador()
        RemoveHandler Application.ThreadException, falha
        If erro IsNot Nothing Then Throw erro
        Dim chave = CStr(Executar(ConnectionString, "select chave from pedidos where número = ? and lançamento = ?", CInt(número), 0)).Trim
        Assert.Matches("^35\d{4}11222333000181650010", chave)
        Assert.Equal("100", CStr(Executar(ConnectionString, "select Status from fatura where chave = ?", chave)).Trim)
        Assert.Matches("^\d{15}$", CStr(Executar(ConnectionString, "select Protocolo from fatura where chave = ?", chave)).Trim)
        Assert.True(File.Exists(Path.Combine(PastaSistema, "NFC-e", "PDF", chave & "-nfe.pdf")))
    End Sub

    ' The SAT device behind ACBrMonitor makes the order's CF-e with the order's payment (a credit card here);
    ' PedidosSAT and the order keep its key, PedidosSAT its number.
    <Fact>
    Public Sub PedidoRecebeCFeSAT()
        Dim número = NovoPedido()
        Executar(ConnectionString, "update caixa set Recebimento = ? where documento = ?", "Cartão Crédito", número)
        Using tela As New FrmRecebimento
            tela.ImprimirSATACBR(número, "52998224725")
        End Using
        Dim chave = CStr(Executar(ConnectionString, "select chave from pedidos where número = ? and lançamento = ?", CInt(número), 0)).Trim
        Assert.Matches("^\d{44}$", chave)
        Assert.Equal(chave, CStr(Executar(ConnectionStringSAT, "select Chave from PedidosSAT where Pedido = ?", CInt(número))))
        Assert.Equal(CDbl(Mid(chave, 32, 6)), CDbl(Executar(ConnectionStringSAT, "select nCFe from PedidosSAT where Pedido = ?", CInt(número))))
        Assert.Contains("<pgto><MP><cMP>03</cMP><vMP>29.90</vMP></MP>", File.ReadAllText(NomeArquivoSat))
    End Sub

    ' F8 prints the order's coupon on the ECF behind ACBrMonitor; F10 cancels it through the Bematech calls (one printer),
    ' and a second F10 finds nothing left to cancel.
    <Fact>
    Public Sub CupomECFCanceladoNoF10()
        NúmeroDoPedido = NovoPedido() : ws_cpf = ""
        Dim antes = ImpressoraFiscal, avisos As List(Of String)
        Try
            ImpressoraFiscal = "Bematech"
            Using janelas As New Avisos, tela As New FrmRecebimento
                tela.Show()
                Tecla(tela, Keys.F8)
                Tecla(tela, Keys.F10)
                Tecla(tela, Keys.F10)
                avisos = janelas.Textos
            End Using
        Finally
            ImpressoraFiscal = antes
        End Try
        Assert.Equal({"Último Cupom Cancelado Com Sucesso!", "Erro de Comunicação, Verifique Sua Impressora!"}, avisos.Where(Function(a) Not a.StartsWith("Confirma")))
    End Sub

    ' The explorer on a CF-e made on the PDV: the SAT view finds its XML (in its month's folder, also as
    ' an order of last month), F3 and "SAT e-mail" attach its PDF, and "Cancelar SAT" cancels it
    ' through the SAT module the PDV's start loads.
    <Fact>
    Public Sub CFeDoPDVNoExplorador()
        Dim número = NovoPedido()
        Using tela As New FrmRecebimento
            tela.ImprimirSATACBR(número, "")
        End Using
        Dim chave = CStr(Executar(ConnectionString, "select chave from pedidos where número = ? and lançamento = ?", CInt(número), 0)).Trim
        ' A PDV just started has no SAT module until its start after the licence check (IniciarVenda) loads one.
        FuncaoSAT = Nothing : TipoTerminal = "TERMINAL"
        ' A header written before its first item has no total yet (other tests leave such orders).
        Executar(ConnectionString, "update pedidos set valor = 0 where lançamento = 0 and valor is null")
        Dim explorador = CType(Padrão("frmProcurarPedido"), frmProcurarPedido)
        Dim avisos As List(Of String)
        Dim mês = Today.AddMonths(-1), xml = Function(dia As Date) PathCFe & "\Vendas\" & dia.ToString("yyyyMM") & "\AD" & chave & ".xml"
        Try
            Using janelas As New Avisos("EnvioEmail", "PrintPreviewDialog")
                Call New FrmPrincipal().IniciarVenda()
                EscreveIni("PDV", "UtilizarNFCe", "N")
                explorador.Show()
                explorador.RadioSAT.Checked = True
                Dim Listar = Sub(dia As Date)
                                 Executar(ConnectionString, "update pedidos set data = ? where número = ? and lançamento = 0", dia, CInt(número))
                                 explorador.dtDataInicialFiltro.Value = dia : explorador.dtDataFinalFiltro.Value = dia
                                 explorador.BotãoFiltrar.PerformClick()
                                 explorador.DataGridProcuraPed.CurrentCell = explorador.DataGridProcuraPed.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = número).Cells(0)
                             End Sub
                ' As an order of last month, its CF-e in that month's folder: that month's view finds it, and F3 its PDF.
                Directory.CreateDirectory(PathCFe & "\Vendas\" & mês.ToString("yyyyMM"))
                File.Move(xml(Today), xml(mês))
                Listar(mês)
                Tecla(explorador, Keys.F3)
                Assert.True(File.Exists(Path.Combine(PathPDF, "AD" & chave & ".pdf")))
                File.Move(xml(mês), xml(Today))
                Listar(Today)
                ' "SAT e-mail" before F3 makes the PDF it attaches; F3 makes it again.
                explorador.Button5.PerformClick()
                Assert.True(File.Exists(nomearquivoPdf), nomearquivoPdf)
                File.Delete(nomearquivoPdf)
                Tecla(explorador, Keys.F3)
                explorador.Button3.PerformClick()
                avisos = janelas.Textos
            End Using
        Finally
            If File.Exists(xml(mês)) Then File.Move(xml(mês), xml(Today))
            explorador.radioPedidos.Checked = True
            explorador.Close()
            EscreveIni("PDV", "UtilizarNFCe", "S")
        End Try
        ' No XML of the CF-e goes missing: in the SAT view, for the cancellation's extract.
        Assert.DoesNotContain(avisos, Function(a) a IsNot Nothing AndAlso (a.Contains("Arquivo Xml não encontrado: " & chave) OrElse a.Contains(chave & ".xml")))
        Assert.True(File.Exists(nomearquivoPdf), nomearquivoPdf)
        ' The cancellation is recorded (Flag 2) and its CF-e kept in SAT\Canceladas.
        Dim cancelamento = CStr(Executar(ConnectionStringSAT, "select Chave from PedidosSAT where Pedido = ? and Flag = '2'", CInt(número)))
        Assert.True(File.Exists(PastaSistema & "SAT\Canceladas\" & Today.ToString("MM-yyyy") & "\CFe" & cancelamento & ".xml"))
    End Sub
End Class
