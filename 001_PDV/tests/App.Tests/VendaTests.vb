Imports System.IO
Imports System.Windows.Forms
Imports Pdv

' The sale screen FrmPrincipal behind the licence check: its Load, which runs
' VerificarLicença (that ends a run without a licence), is not raised; the tests call what Load does
' around it (PrepararTela, then IniciarVenda) and type into the screen through its key handlers.
<SobAvisos>
Public Class VendaTests
    Private Class Tela
        Inherits FrmPrincipal
        Protected Overrides Sub OnLoad(e As EventArgs)
        End Sub
    End Class

    Shared Sub New()
        AbrirBancos()
    End Sub

    ' Runs a step while the dialogs it opens are answered: a message box with `resposta`, any other
    ' dialog by `dialogo`. Returns how many message boxes were shown.
    Private Shared Function Responder(passo As Action, Optional resposta As DialogResult = DialogResult.OK, Optional dialogo As Action(Of Form) = Nothing) As Integer
        Dim caixas = 0
        Dim vistos As New HashSet(Of Form)
        Dim relógio As New Timer With {.Interval = 100}
        AddHandler relógio.Tick, Sub()
                                     For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso x.Modal).ToList()
                                         If f.GetType().Name = "MessageBoxForm" Then
                                             If vistos.Add(f) Then caixas += 1
                                             f.DialogResult = resposta
                                         ElseIf dialogo IsNot Nothing AndAlso vistos.Add(f) Then
                                             f.BeginInvoke(Sub() dialogo(f))
                                         End If
                                     Next
                                 End Sub
        relógio.Start()
        passo()
        relógio.Stop()
        Return caixas
    End Function

    Private Shared Function NovaTela() As Tela
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        ' The [PDV] settings these sales rest on (other tests rewrite estoque.ini).
        For Each chave In {"PermitirDigitarQuantidade=S", "quantidadeinteiro=N", "PermitirExcluirItens=S", "ResponsavelPedido=N", "PedirObservacao=N", "imprimirecfacbr=N"}
            EscreveIni("PDV", chave.Split("="c)(0), chave.Split("="c)(1))
        Next
        Dim tela As New Tela
        tela.PrepararTela()
        tela.Show()
        Return tela
    End Function

    Private Shared Sub Digitar(tela As Tela, texto As String)
        tela.TxtCódigoProduto.Text = texto
        Tecla(tela.TxtCódigoProduto, Keys.Enter)
    End Sub

    ' A product whose code (5 characters, not a number) the sale screen looks up by code.
    Private Shared Function NovoProduto(preço As Decimal, Optional atalho As String = "") As String
        Dim código = "T" & New Random().Next(1000, 9999)
        Executar(ConnectionString, "insert into produtos (estoque_codigo, estoque_referência, estoque_descrição, estoque_DescrReduzida, estoque_tabela, estoque_ativo, saídas, entradas, Estoque_Anterior) values (?, ?, ?, ?, ?, -1, 0, 0, 10)",
                 código, "R" & código, "PRODUTO " & código, atalho, preço)
        Return código
    End Function

    Private Shared Function Pedido(coluna As String, número As Object, lançamento As Integer) As Object
        Return Executar(ConnectionString, "select " & coluna & " from pedidos where número = ? and lançamento = ?", CInt(número), lançamento)
    End Function

    ' After the licence check the start takes the company the databases opened, the ini flags and
    ' the ACBrMonitor handshake, and leaves the terminal free.
    <Fact>
    Public Sub InícioDepoisDaLicença()
        EscreveIni("NotaFiscal", "PathAcBrNfeMonitor", Path.Combine(AppDomain.CurrentDomain.BaseDirectory.Replace(Path.Combine("tests", "App.Tests"), "src"), "ACBrMonitor"))
        EscreveIni("PDV", "UtilizarComanda", "S")
        TipoTerminal = "TERMINAL"
        Dim tela = NovaTela()
        tela.IniciarVenda()
        EscreveIni("PDV", "UtilizarComanda", "N")
        Assert.True(UtilizarComanda)
        Assert.Equal(CodEmpresa, CódigoDaEmpresa)
        Assert.Equal(tela.Empresas.Fantasia, Empresa.Fantasia)
        Assert.Equal("Terminal Livre", tela.TxtDescrição.Text)
        tela.Hide()
    End Sub

    ' Quantity 2 and a code, then a second product by its shortcut, then a discount of 0,50 on
    ' the last item (DV, typed in cents in FrmValor): one pedidos row each, the header holds the total.
    <Fact>
    Public Sub VendaPorCódigoAtalhoEDesconto()
        UtilizarDescrição = False
        UtilizarComanda = False
        Dim tela = NovaTela()
        Dim café = NovoProduto(5.5D)
        Dim atalho = Chr(65 + New Random().Next(26)) & Chr(65 + New Random().Next(26))
        Executar(ConnectionString, "delete from produtos where estoque_DescrReduzida = ?", atalho)
        NovoProduto(4D, atalho)
        If Executar(ConnectionString, "select count(*) from produtos where estoque_DescrReduzida = 'DV'") = 0 Then NovoProduto(0D, "DV")
        Digitar(tela, "2")
        Digitar(tela, café)
        Dim número = NúmeroDoPedido
        ' The shortcut and the discount typed in lower case find their products, as Jet compares text.
        Digitar(tela, atalho.ToLower())
        Responder(Sub() Digitar(tela, "dv"), dialogo:=Sub(f)
                                                         Dim valor = CType(f, FrmValor).txtValor
                                                         valor.Text = "50"
                                                         Tecla(valor, Keys.Enter)
                                                     End Sub)
        Assert.Equal(2.0, CDbl(Pedido("qte", número, 1)))
        Assert.Equal(café, Pedido("produto", número, 1))
        Assert.Equal(4D, CDec(Pedido("valor", número, 2)))
        Assert.Equal(-0.5D, CDec(Pedido("valor", número, 3)))
        Assert.Equal(14.5D, CDec(Pedido("valor", número, 0)))
        Assert.Equal("14,50", tela.TxtTotalPedido.Text)
        tela.Hide()
    End Sub

    ' An unknown code is refused with a message and writes nothing; a discount above the item's
    ' value is refused too.
    <Fact>
    Public Sub CódigoDesconhecidoEDescontoMaiorQueOItem()
        UtilizarDescrição = False
        UtilizarComanda = False
        Dim tela = NovaTela()
        Assert.Equal(1, Responder(Sub() Digitar(tela, "Z9Z9Z")))
        Assert.Equal("*** Produto Não Encontrado ***", tela.TxtDescrição1.Text)
        Assert.Equal(0, NúmeroDoPedido)
        ' Esc on the price of a first item of price 0 leaves no order open and no header of it.
        Dim pedidos = CInt(Executar(ConnectionString, "select count(*) from pedidos"))
        Responder(Sub() Digitar(tela, NovoProduto(0D)), dialogo:=Sub(f) Tecla(CType(f, FrmValor).txtValor, Keys.Escape))
        Assert.Equal(0, NúmeroDoPedido)
        Assert.Equal(pedidos, CInt(Executar(ConnectionString, "select count(*) from pedidos")))
        Digitar(tela, NovoProduto(3D))
        If Executar(ConnectionString, "select count(*) from produtos where estoque_DescrReduzida = 'DV'") = 0 Then NovoProduto(0D, "DV")
        Dim caixas = Responder(Sub() Digitar(tela, "DV"), dialogo:=Sub(f)
                                                                       Dim valor = CType(f, FrmValor).txtValor
                                                                       valor.Text = "500"
                                                                       Tecla(valor, Keys.Enter)
                                                                   End Sub)
        Assert.Equal(1, caixas)
        Assert.Null(Pedido("valor", NúmeroDoPedido, 2))
        tela.Hide()
    End Sub

    ' An item deleted, a complement on another, then F10 clears the whole order.
    <Fact>
    Public Sub ExcluirItemComplementoELimpar()
        UtilizarDescrição = False
        UtilizarComanda = False
        Dim tela = NovaTela()
        Digitar(tela, NovoProduto(2D))
        Digitar(tela, NovoProduto(3D))
        Dim número = NúmeroDoPedido
        Responder(Sub() tela.ExcluirItemNoPedido(1))
        Assert.Null(Pedido("valor", número, 1))
        Assert.Equal(3D, CDec(Pedido("valor", número, 0)))
        tela.RegravarItemComplemento(número, 2, "SEM GELO")
        Assert.Equal("SEM GELO", Pedido("descrição2", número, 2))
        tela.ExibirDatagrid()
        Responder(Sub() Tecla(tela, Keys.F10), DialogResult.Yes)
        Assert.Equal(0, CInt(Executar(ConnectionString, "select count(*) from pedidos where número = ?", CInt(número))))
        ' The only item deleted: the next order counts its items from one.
        Digitar(tela, NovoProduto(2D))
        Responder(Sub() tela.ExcluirItemNoPedido(1))
        Digitar(tela, NovoProduto(3D))
        Assert.Equal("1 Itens", tela.Label1.Text)
        ' One of two items deleted, then another sold: the count goes on from the recount.
        Digitar(tela, NovoProduto(4D))
        Responder(Sub() tela.ExcluirItemNoPedido(1))
        Digitar(tela, NovoProduto(5D))
        Assert.Equal("2 Itens", tela.Label1.Text)
        tela.Hide()
    End Sub

    ' Enter on an empty code ends the sale; FrmTelaReceber takes 20,00 in cash for 9,00: one
    ' caixa row of 9,00, the order received, the screen free for the next sale.
    <Fact>
    Public Sub FinalizarVendaEmDinheiro()
        UtilizarDescrição = False
        UtilizarComanda = False
        Cantina = False
        TipoTerminal = "CAIXA"
        EscreveIni("PDV", "ResponsavelPedido", "N")
        Dim tela = NovaTela()
        Digitar(tela, "3")
        Digitar(tela, NovoProduto(3D))
        Dim número = NúmeroDoPedido
        Responder(Sub() Digitar(tela, ""), DialogResult.Yes, Sub(f)
                                                                 Dim receber = CType(f, FrmTelaReceber)
                                                                 receber.txtValorRecebto.Text = "20,00"
                                                                 receber.BtnConfirmar.PerformClick()
                                                             End Sub)
        Assert.Equal(9D, CDec(Executar(ConnectionString, "select valor from caixa where documento = ? and Recebimento = 'Dinheiro'", CStr(número))))
        Assert.Equal("1", CStr(Pedido("status", número, 0)))
        Assert.Equal(0, NúmeroDoPedido)
        tela.Hide()
    End Sub

    ' A cantina student's sale ends from his balance: 50,00 less 6,00 in his newest credit row. With
    ' [pedido] imprimir=S and no question asked, the receipt prints (here, to its preview) at once.
    <Fact>
    Public Sub FinalizarVendaPeloSaldoDaCantina()
        UtilizarDescrição = False
        UtilizarComanda = False
        TipoTerminal = "CAIXA"
        Dim aluno = New Random().Next(100000, 999999)
        Executar(CaixaTelasTests.ServidorCantina, "insert into clientes (a_rgm, nome, saldo) values (?, 'ALUNO', 50)", aluno)
        Executar(CaixaTelasTests.ServidorCantina, "insert into creditos (a_rgm, lançamento, saldo, credito) values (?, 1, 50, 50)", aluno)
        Dim cantinaAntes = ConnectionStringSaldo
        ConnectionStringSaldo = CaixaTelasTests.ServidorCantina : Cantina = True
        conexaoCantina = Activator.CreateInstance(GetType(Caixa).Assembly.GetType("System.Data.OleDb.OleDbConnection"), {ConnectionStringSaldo})
        For Each ajuste In {("pedido", "imprimir", "S"), ("pedido", "PerguntarImprimir", "N"), ("Caixa", "VisualizarPedido", "S")}
            EscreveIni(ajuste.Item1, ajuste.Item2, ajuste.Item3)
        Next
        Dim tela = NovaTela(), impresso = ""
        Try
            Digitar(tela, NovoProduto(6D))
            ws_codcli = aluno : Saldo = 50
            Responder(Sub() Digitar(tela, ""), DialogResult.Yes, Sub(f)
                                                                     impresso = f.Text
                                                                     f.Close()
                                                                 End Sub)
        Finally
            Cantina = False : ConnectionStringSaldo = cantinaAntes : ws_codcli = 0
            EscreveIni("pedido", "imprimir", "N") : EscreveIni("Caixa", "VisualizarPedido", "N")
            tela.Hide()
        End Try
        Assert.Equal(44D, CDec(Executar(CaixaTelasTests.ServidorCantina, "select saldo from creditos where a_rgm = ?", aluno)))
        Assert.Equal("Cupom 2° Via", impresso)
    End Sub

    ' On a terminal: the sale gets the next comanda number; Enter on an empty code closes it and
    ' FrmNúmeroComanda shows the number.
    <Fact>
    Public Sub FecharComandaNoTerminal()
        UtilizarDescrição = False
        UtilizarComanda = False
        TipoTerminal = "TERMINAL"
        Dim tela = NovaTela()
        Digitar(tela, NovoProduto(2D))
        Digitar(tela, NovoProduto(3D))
        Dim número = NúmeroDoPedido, comanda = CStr(NúmeroComanda), mostrada = ""
        Responder(Sub() Digitar(tela, ""), DialogResult.Yes, Sub(f)
                                                                 mostrada = CType(f, FrmNúmeroComanda).TxtComandaGerada.Text
                                                                 Tecla(CType(f, FrmNúmeroComanda).TxtComandaGerada, Keys.Enter)
                                                             End Sub)
        Assert.Equal(comanda, mostrada)
        Assert.Equal(comanda, CStr(Pedido("comanda", número, 2)))
        Assert.Equal(0, NúmeroDoPedido)
        TipoTerminal = ""
        tela.Hide()
    End Sub

    ' The product search (F2) opens and finds a product by part of its description; a mouse
    ' click on the first row (the current one, which Mono's CellClick meets unselected) selects it,
    ' and the list has no empty new row. With "Obs" ticked, a text of its note finds it under its
    ' brand, and not under another.
    <Fact>
    Public Sub ProcurarProduto()
        Dim código = NovoProduto(7.25D)
        Executar(ConnectionString, "insert into marca (código, marca) values (?, ?), (?, ?)", código.Substring(1), "MARCA " & código, código.Substring(1) & "0", "OUTRA " & código)
        Executar(ConnectionString, "update produtos set estoque_memo = ?, estoque_marca = ? where estoque_codigo = ?", "NOTA " & código, código.Substring(1), código)
        Using procura As New procuraprodutos
            procura.Show()
            procura.txtProcurarPor.Text = código
            procura.btProcurar.PerformClick()
            Dim grade = procura.DataGridViewProcuraProduto
            Dim linhas = grade.Rows.Cast(Of DataGridViewRow).Where(Function(r) CStr(r.Cells(0).Value) = código).ToList()
            Assert.Single(linhas)
            Assert.Equal("7.25", CStr(linhas(0).Cells("Preço").Value).Replace(",", "."))
            Dim célula = grade.GetCellDisplayRectangle(1, 0, False)
            GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grade, {New MouseEventArgs(MouseButtons.Left, 1, célula.X + 3, célula.Y + 3, 0)})
            Assert.Equal(código, CStr(grade.SelectedRows(0).Cells(0).Value))
            Assert.Equal(1, grade.Rows.Count)
            procura.CheckProcurarOBS.Checked = True
            For Each marca In {("MARCA " & código, 1), ("OUTRA " & código, 0)}
                procura.txtmarca.Text = marca.Item1 : procura.txtProcurarPor.Text = "NOTA " & código
                procura.btProcurar.PerformClick()
                Assert.Equal(marca.Item2, procura.DataGridViewProcuraProduto.Rows.Count)
            Next
            ' With "Ref" ticked its reference finds it too, and "not zero" reads the stock shown (0 + 5 in).
            Executar(ConnectionString, "update produtos set Estoque_Anterior = 0, entradas = 5 where estoque_codigo = ?", código)
            procura.CheckProcurarOBS.Checked = False : procura.CheckProcurarREFCodBarras.Checked = True : procura.CheckNaoListarZero.Checked = True
            procura.txtmarca.Text = "MARCA " & código : procura.txtProcurarPor.Text = "R" & código
            procura.btProcurar.PerformClick()
            Assert.Equal(1, procura.DataGridViewProcuraProduto.Rows.Count)
        End Using
    End Sub

    ' F3, Relatórios: "Produtos vendidos no período" totals money as money, as Jet does: 6 x 12,95 is 77,70.
    <Fact>
    Public Sub ProdutosVendidosTotalEmDinheiro()
        Dim código = NovoProduto(12.95D)
        Executar(ConnectionString, "insert into pedidos (número, lançamento, produto, descrição, qte, valor, data) values (?, 1, ?, 'X', 6, 12.95, ?)", New Random().Next(100000, 999999), código, Today)
        Using tela As New FrmRelatórios
            tela.Show()
            tela.cboRelatorio.SelectedIndex = 3
            tela.cmdGerar.PerformClick()
            Dim linha = tela.DataGridViewRelatorio.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Código").Value) = código)
            Assert.Equal(Of Object)(77.7D, linha.Cells("Total").Value)
        End Using
    End Sub

    ' F3 with the credit check on: a known customer shows the credit left; one whose open
    ' retiras pass the limit gets the warning; an unknown code is refused.
    <Fact>
    Public Sub ClientePorCódigoComLimite()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        EscreveIni("PDV", "VerificarLimiteDeCredito", "S")
        Dim código = New Random().Next(100000, 999999)
        Executar(ConnectionString, "insert into clientes (codigoCliente, RazaoSocial, Pessoa, LimiteCredito) values (?, 'ANA', 'F', 100)", código)
        Executar(ConnectionString, "insert into retirada (cliente, pedido, produto, qte, valor, flag, pedidoagrupado) values (?, '1', 'X', 2, 15, '0', '')", código)
        Using dialogo As New FrmCodCliente
            dialogo.Show()
            Dim Enter = Sub(texto As String) Responder(Sub()
                                                           dialogo.txtCodCli.Text = texto
                                                           dialogo.txtCodCli_KeyDown(dialogo.txtCodCli, New KeyEventArgs(Keys.Enter))
                                                       End Sub)
            ws_codcli = 0
            Assert.Equal(1, Responder(Sub()
                                          dialogo.txtCodCli.Text = "999999999"
                                          dialogo.txtCodCli_KeyDown(dialogo.txtCodCli, New KeyEventArgs(Keys.Enter))
                                      End Sub))
            Assert.Equal(0, ws_codcli)
            Enter(CStr(código))
            Assert.Equal("ANA R$ 70", CType(Padrão("FrmPrincipal"), FrmPrincipal).Label10.Text)
            Executar(ConnectionString, "insert into retirada (cliente, pedido, produto, qte, valor, flag, pedidoagrupado) values (?, '2', 'X', 1, 80, '0', '')", código)
            CType(Padrão("FrmPrincipal"), FrmPrincipal).Label10.Text = ""
            Assert.Equal(1, Responder(Sub() dialogo.VerificarLimiteRetiradoCliente(CStr(código))))
            Assert.Equal("", CType(Padrão("FrmPrincipal"), FrmPrincipal).Label10.Text)
        End Using
        EscreveIni("PDV", "VerificarLimiteDeCredito", "N")
    End Sub

    ' Leaving the PDV warns of today's grouped retiras not yet paid.
    <Fact>
    Public Sub EncerrarAvisaRetirasAgrupadas()
        Executar(ConnectionString, "insert into retirada (cliente, pedido, produto, qte, valor, flag, pedidoagrupado, data) values (1, '3', 'X', 1, 5, '0', '55', ?)", Today)
        Dim tela = NovaTela()
        Assert.Equal(1, Responder(Sub() tela.EncerrarTela()))
        tela.Hide()
    End Sub
End Class
