Imports Pdv
Imports System.Windows.Forms

' The sale screen's cash keys (F4, F5, F7, F8, F12) behind the licence check, as FrmPrincipal opens them.
<SobAvisos>
Public Class CaixaTelasTests
    ' The cantina connection as the sale screen's start leaves it.
    Friend Const ServidorCantina = "Provider=SQLOLEDB;Data Source=127.0.0.1;Initial Catalog=cantina"

    Shared Sub New()
        AbrirBancos()
    End Sub

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ' F4: a sale with no customer (cliente 0, "Consumidor") is listed, and a click on it shows its two items;
    ' F9 on it (a grouped retira) leaves FrmRecebimento's F7 no CPF of an earlier note.
    <Fact>
    Public Sub ExploradorListaVendaSemClienteEItens()
        Dim número = New Random().Next(100000, 999999)
        Executar(ConnectionString, "insert into pedidos (número, lançamento, produto, descrição, qte, valor, data, cliente) values (?, 1, 'P1', 'CANETA', 2, 10, ?, 0)", número, Today)
        Executar(ConnectionString, "insert into pedidos (número, lançamento, produto, descrição, qte, valor, data, cliente) values (?, 2, 'P2', 'LAPIS', 4, 2.5, ?, 0)", número, Today)
        ws_codcli = 0
        Call New FrmPrincipal().GravarHeaderDoPedido(CStr(número))
        Executar(ConnectionString, "update pedidos set obs = 'Agrupa Retira' where número = ? and lançamento = 0", número)
        ' A header written before its first item has no total yet (other tests leave such orders).
        Executar(ConnectionString, "update pedidos set valor = 0 where lançamento = 0 and valor is null")
        Dim tela = CType(Padrão("frmProcurarPedido"), frmProcurarPedido)
        Try
            tela.Show()
            Dim linha = tela.DataGridProcuraPed.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells(0).Value) = número)
            Assert.Equal("Consumidor", CStr(linha.Cells("Cliente").Value))
            Assert.Equal(30D, CDec(linha.Cells("Valor").Value))
            tela.DataGridProcuraPed.CurrentCell = linha.Cells(0)
            tela.GetType.GetMethod("DataGridProcuraPed_CellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tela, {tela.DataGridProcuraPed, New DataGridViewCellEventArgs(0, linha.Index)})
            Assert.Equal({"CANETA", "LAPIS"}, tela.DataGridViewItens.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("descrição").Value).Trim).ToArray)
            ws_cpf = "12345678900"
            Using New Avisos("FrmRecebimento")
                Tecla(tela, Keys.F9)
            End Using
            Assert.Equal("", ws_cpf)
        Finally
            tela.Close()
        End Try
    End Sub

    ' F4, the "Caixa" view: a day's opening, sale and sangria make the cash balance shown under the list;
    ' F7 sums the period's SAT sales.
    <Fact>
    Public Sub ResumoDoCaixaDoDia()
        Dim dia = New Date(2001, 2, 3).AddDays(New Random().Next(0, 3000))
        Executar(ConnectionString, "delete from caixa where data = ?", dia)
        For Each l In {("Saldo Inicial", 100D), ("Dinheiro", 30D), ("Sangria", 20D)}
            Executar(ConnectionString, "insert into caixa (lançamento, data, dc, recebimento, valor, documento) values (1, ?, 'C', ?, ?, '1')", dia, l.Item1, l.Item2)
        Next
        Dim tela = CType(Padrão("frmProcurarPedido"), frmProcurarPedido)
        Try
            tela.Show()
            tela.dtDataInicialFiltro.Value = dia : tela.dtDataFinalFiltro.Value = dia
            tela.RadioResumo.Checked = True
            Assert.Equal(3, tela.DataGridProcuraPed.Rows.Count)
            Assert.Equal("Sdo Caixa R$ 110,00", tela.LblSdoCaixa.Text)
            ' F7: the period's SAT sales, on a date whose day could be read as its month (5 April).
            Dim diaSAT = New Date(dia.Year, 4, 5)
            Executar(ConnectionStringSAT, "delete from PedidosSAT where Data = ?", diaSAT)
            Executar(ConnectionStringSAT, "insert into PedidosSAT (Pedido, Data, Flag, Valor, vicms) values (1, ?, '0', 7.25, 0.5)", diaSAT)
            tela.dtDataInicialFiltro.Value = diaSAT : tela.dtDataFinalFiltro.Value = diaSAT
            Using janelas As New Avisos
                Tecla(tela, Keys.F7)
                Assert.Equal({"Vendas do período R$ 7,25 Valor ICMS R$ 0,50"}, janelas.Textos)
            End Using
        Finally
            tela.radioPedidos.Checked = True
            tela.Close()
        End Try
    End Sub

    ' F4, Delete on an order of the day: its cash entry and its rows go, after the confirmation. The
    ' order of a cantina student with two credit rows (6,00 and 4,00) gives its 30,75 back: 40,75 in all.
    <Fact>
    Public Sub ExcluirPedidoComSeuCaixa()
        Dim aluno = New Random().Next(100000, 999999)
        Executar(ConnectionString, "insert into clientes (codigoCliente, RazaoSocial, Pessoa) values (?, 'ALUNO', 'F')", aluno)
        Dim número = CaixaSATTests.NovoPedido(aluno)
        Executar(ConnectionString, "insert into caixa (lançamento, data, dc, recebimento, valor, documento) values (1, ?, 'C', 'Dinheiro', 30.75, ?)", Today, número)
        Dim cantinaAntes = ConnectionStringSaldo
        ConnectionStringSaldo = ServidorCantina : Cantina = True
        Executar(ServidorCantina, "insert into creditos (a_rgm, lançamento, saldo, credito) values (?, 1, 6, 10), (?, 2, 4, 4)", aluno, aluno)
        Dim tela = CType(Padrão("frmProcurarPedido"), frmProcurarPedido)
        Dim avisos As List(Of String)
        Try
            tela.Show()
            Dim linha = tela.DataGridProcuraPed.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = número)
            tela.DataGridProcuraPed.CurrentCell = linha.Cells(0)
            Using janelas As New Avisos
                Tecla(tela, Keys.Delete)
                avisos = janelas.Textos
            End Using
        Finally
            tela.Close()
            Cantina = False : ConnectionStringSaldo = cantinaAntes : ws_codcli = 0
        End Try
        Assert.Equal(40.75D, CDec(Executar(ServidorCantina, "select sum(saldo) from creditos where a_rgm = ?", aluno)))
        Assert.Contains("Registro excluído.", avisos)
        Assert.Equal(0, CInt(Executar(ConnectionString, "select count(*) from pedidos where número = ?", CInt(número))))
        Assert.Equal(0, CInt(Executar(ConnectionString, "select count(*) from caixa where documento = ?", número)))
    End Sub

    ' F5: typing part of a name leaves only the customers whose name holds it; Enter with none left keeps the list.
    <Fact>
    Public Sub ClientesFiltradosPeloNome()
        Dim código = New Random().Next(100000, 999999)
        Executar(ConnectionString, "insert into clientes (codigoCliente, RazaoSocial, Pessoa) values (?, ?, 'F')", código, "ZULEICA " & código)
        Dim tela = CType(Padrão("ExplorarClientes"), ExplorarClientes)
        Try
            tela.Show()
            tela.Palavra.Text = "ZULEICA " & código
            Assert.Equal(1, tela.DataGridViewClientes.Rows.Count)
            Assert.Equal(código, CInt(tela.DataGridViewClientes.Rows(0).Cells("Código").Value))
            ' Enter on a name that leaves no rows keeps the list open.
            tela.Palavra.Text = "NINGUEM " & código
            Assert.Equal(0, tela.DataGridViewClientes.Rows.Count)
            Tecla(tela.DataGridViewClientes, Keys.Enter)
            Assert.True(tela.Visible)
        Finally
            tela.Close()
        End Try
    End Sub

    ' F5: sorted by Estado (the SELECT's UF), by Telefone and by Empresa/Nome, the order it opens with; the cantina extract (Extrato) of one opens with his sales, to the end of the end day.
    <Fact>
    Public Sub ClientesPorEstadoETelefoneEExtrato()
        Dim código = New Random().Next(100000, 999999)
        For Each c In {(código, "SP", "1190000000", "B"), (código + 1, "AM", "9290000000", "A")}
            Executar(ConnectionString, "insert into clientes (codigoCliente, RazaoSocial, Pessoa) values (?, ?, 'F')", c.Item1, "XENIA " & código & " " & c.Item4)
            Executar(ConnectionString, "insert into Enderecos (CodCli, Codigo, Estado) values (?, 1, ?)", c.Item1, c.Item2)
            Executar(ConnectionString, "insert into Telefones (CodCli, Codigo, Telefone) values (?, 1, ?)", c.Item1, c.Item3)
        Next
        Dim tela = CType(Padrão("ExplorarClientes"), ExplorarClientes)
        Try
            tela.Show()
            Assert.Equal("Empresa/Nome", tela.CmbClassificar.Text)
            For Each ordem In {("Estado", código + 1), ("Telefone", código), ("Empresa/Nome", código + 1)}
                tela.CmbClassificar.SelectedItem = ordem.Item1
                tela.Palavra.Text = "" : tela.Palavra.Text = "XENIA " & código
                Assert.Equal(ordem.Item2, CInt(tela.DataGridViewClientes.Rows(0).Cells("Código").Value))
            Next
        Finally
            tela.Close()
        End Try
        Dim cantina = ConnectionStringSaldo
        ConnectionStringSaldo = ServidorCantina : codcli = código
        conexaoCantina = Activator.CreateInstance(GetType(Caixa).Assembly.GetType("System.Data.OleDb.OleDbConnection"), {ConnectionStringSaldo})
        Executar(ConnectionStringSaldo, "insert into vendas (a_rgm, pedido, produto, descrição, qtde, valor, data, contador) values (?, 1, 'P1', 'SUCO', 2, 4.5, ?, 1)", código, Today)
        ' A sale later in the day than the time the end picker holds is still the end day's.
        Executar(ConnectionStringSaldo, "insert into vendas (a_rgm, pedido, produto, descrição, qtde, valor, data, contador) values (?, 2, 'P2', 'AGUA', 1, 2, ?, 2)", código, Today.AddMinutes(1439))
        Try
            Using janelas As New Avisos, extrato As New Extrato
                extrato.Show()
                Assert.Equal("SUCO", CStr(extrato.DataGridView1.Rows(0).Cells("descrição").Value))
                Assert.Equal("AGUA", CStr(extrato.DataGridView1.Rows(1).Cells("descrição").Value))
            End Using
        Finally
            ConnectionStringSaldo = cantina
        End Try
    End Sub

    ' F6: a sangria above the day's cash (opening + cash sales - sangrias) is refused; one within it is written, and printed on the fiscal printer.
    <Fact>
    Public Sub SangriaLimitadaAoSaldoDoDia()
        Dim dia = New Date(2001, 2, 3).AddDays(New Random().Next(0, 3000))
        Executar(ConnectionString, "delete from caixa where data = ?", dia)
        For Each l In {("Saldo Inicial", 100D), ("Dinheiro", 30D)}
            Executar(ConnectionString, "insert into caixa (lançamento, data, dc, recebimento, valor, documento) values (1, ?, 'C', ?, ?, '0')", dia, l.Item1, l.Item2)
        Next
        ' The shared connection, as the sale screen leaves it.
        CódigoDaEmpresa = 1 : Conexao = Activator.CreateInstance(GetType(Caixa).Assembly.GetType("System.Data.OleDb.OleDbConnection"), {ConnectionString})
        Dim avisos As List(Of String)
        Using janelas As New Avisos
            For Each valor In {"500", "30"}
                Using tela As New FrmSangria
                    tela.Show()
                    tela.txtData.Value = dia
                    tela.txtDescrição.Text = "Cafe" : tela.txtSaldoInicial.Text = valor
                    tela.Button1.PerformClick()
                End Using
            Next
            avisos = janelas.Textos
        End Using
        Assert.Contains(avisos, Function(a) a IsNot Nothing AndAlso a.Contains("insuficiente para Sangria de 500"))
        Assert.Equal(30D, CDec(Executar(ConnectionString, "select sum(valor) from caixa where data = ? and dc = 'D' and recebimento = 'Sangria CAFE'", dia)))
        ' On the fiscal printer (ACBrMonitor, started as its tests start it), a sangria of 1.000,00 prints.
        Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(GetType(ACBrMonitorTests).TypeHandle)
        Executar(ConnectionString, "insert into caixa (lançamento, data, dc, recebimento, valor, documento) values (1, ?, 'C', 'Dinheiro', 1000, '0')", dia)
        EscreveIni("PDV", "imprimirecfacbr", "S")
        Try
            Using janelas As New Avisos
                Using tela As New FrmSangria
                    tela.Show()
                    tela.txtData.Value = dia
                    tela.txtDescrição.Text = "Cafe" : tela.txtSaldoInicial.Text = "1000"
                    tela.Button1.PerformClick()
                End Using
                avisos = janelas.Textos
            End Using
        Finally
            EscreveIni("PDV", "imprimirecfacbr", "N")
        End Try
        Assert.DoesNotContain(avisos, Function(a) a IsNot Nothing AndAlso a.StartsWith("erro na impressão"))
        Assert.Equal(1030D, CDec(Executar(ConnectionString, "select sum(valor) from caixa where data = ? and dc = 'D' and recebimento = 'Sangria CAFE'", dia)))
    End Sub

    ' Opening with no amount asks first and writes nothing when not confirmed; 100,00 writes the opening entry.
    <Fact>
    Public Sub AberturaDeCaixa()
        CódigoDaEmpresa = 1 : CódigoOperador = New Random().Next(100000, 999999) : WS_Opção = ""
        Dim Abertura = Function() CInt(Executar(ConnectionString, "select count(*) from caixa where operador = ? and recebimento = 'Saldo Inicial' and valor = 100", CStr(CódigoOperador)))
        Using janelas As New Avisos
            For Each valor In {"", "100,00"}
                Using tela As New FrmAberturaDeCaixa
                    tela.Show()
                    tela.txtSaldoinicial.Text = valor
                    Tecla(tela.txtSaldoinicial, Keys.Enter)
                End Using
                Assert.Equal(If(valor = "", 0, 1), Abertura())
            Next
            ' "Abertura" of the Caixa program opens the same form (its default instance): 100,00 is a second opening.
            Dim janela = CType(Padrão("FrmAberturaDeCaixa"), FrmAberturaDeCaixa)
            Dim digitar As EventHandler = Sub()
                                              If janela.Visible Then janela.BeginInvoke(Sub()
                                                                                        janela.txtSaldoinicial.Text = "100,00"
                                                                                        Tecla(janela.txtSaldoinicial, Keys.Enter)
                                                                                    End Sub)
                                          End Sub
            AddHandler janela.VisibleChanged, digitar
            Clique(CType(Padrão("Caixa"), Caixa).cmdAbreCaixa)
            RemoveHandler janela.VisibleChanged, digitar
            Assert.Equal(2, Abertura())
        End Using
    End Sub

    ' F11: a company on its SQL server (TipoBcoDados SQL) starts with the server as the main database and its
    ' local file as the off-line copy; the day's orders kept there go to the server once; a second run copies nothing.
    <Fact>
    Public Sub MovimentoOffLineTransferidoUmaVez()
        Dim dia = New Date(2001, 2, 3).AddDays(New Random().Next(0, 3000))
        Dim número = New Random().Next(100000, 999999)
        Dim local = ConnectionString, servidor = ""
        Executar(local, "insert into pedidos (número, lançamento, produto, qte, valor, data, cliente) values (?, 1, 'P1', 1, 4, ?, 0)", número, dia)
        ' The stand-in keeps the server's database as <NomeDoBanco>.mdb beside the program: servidor/emp01.mdb.
        IO.Directory.CreateDirectory(App_Path() & "servidor")
        Executar(ConnectionStringEmpresa, "update empresa set TipoBcoDados = 'SQL', Servidor = '127.0.0.1', NomeDoBanco = 'servidor\emp01' where código = 1")
        Try
            Using janelas As New Avisos, tela As New TransferirMovimentoOff
                TipoTerminal = "TERMINAL"
                Dim pdv As New FrmPrincipal
                pdv.AbreBancodeDados("1") : pdv.IniciarVenda()
                servidor = ConnectionString
                ' The day's opening on the server reads back as today and is found again; F11 leaves the local one there.
                Dim valor = New Random().Next(1000, 9999)
                Executar(local, "insert into caixa (lançamento, data, dc, recebimento, valor, documento) values (1, ?, 'C', 'Saldo Inicial', ?, '0')", Today, valor)
                CódigoOperador = valor : WS_Opção = "" : CaixaAberto = False
                Using abertura As New FrmAberturaDeCaixa
                    abertura.Show() : abertura.txtSaldoinicial.Text = valor & ",00" : Tecla(abertura.txtSaldoinicial, Keys.Enter)
                End Using
                Assert.Equal(Today, CDate(Executar(servidor, "select data from caixa where operador = ? and valor = ?", CStr(valor), valor)))
                Assert.True(CaixaAberto)
                tela.Show()
                tela.dtData.Value = dia
                For Each copiados In {1, 0}
                    tela.cmdTransferir.PerformClick()
                    Assert.StartsWith("pedidos: " & copiados & " de 1", tela.txtResultado.Text)
                Next
                tela.dtData.Value = Today : tela.cmdTransferir.PerformClick()
                Assert.Equal(1, CInt(Executar(servidor, "select count(*) from caixa where data = ? and recebimento = 'Saldo Inicial' and valor = ?", Today, valor)))
            End Using
        Finally
            Executar(ConnectionStringEmpresa, "update empresa set TipoBcoDados = '', Servidor = null, NomeDoBanco = null where código = 1")
            ConnectionString = local : TipoBcoDados = ""
            Conexao = Activator.CreateInstance(GetType(Caixa).Assembly.GetType("System.Data.OleDb.OleDbConnection"), {local})
        End Try
        Assert.Equal(1, CInt(Executar(servidor, "select count(*) from pedidos where número = ?", número)))
    End Sub

    ' An unknown code is refused; 3 units leave this store's stock and enter the other store's.
    <Fact>
    Public Sub TransferênciaDeEstoqueEntreLojas()
        Dim loja2 = App_Path() & "loja2\emp01.mdb"
        Dim conexãoLoja2 = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & loja2 & ";User Id=admin;Password=;"
        IO.Directory.CreateDirectory(App_Path() & "loja2")
        If CInt(Executar(ConnectionStringEmpresa, "select count(*) from empresa where código = 2")) = 0 Then
            Executar(ConnectionStringEmpresa, "insert into empresa (código, empresa, Fantasia, bancodedados) values (2, 'LOJA 2', 'LOJA 2', ?)", loja2)
        End If
        Dim código = "T" & New Random().Next(100000, 999999)
        For Each banco In {ConnectionString, conexãoLoja2}
            Executar(banco, "insert into produtos (estoque_codigo, estoque_referência, estoque_descrição, estoque_tabela, estoque_anterior, entradas, saídas) values (?, ?, 'CANETA', 1, 10, 0, 0)", código, código)
        Next
        Dim avisos As List(Of String)
        Using janelas As New Avisos, tela As New FrmEstoque
            tela.Show()
            For Each c In {"X" & código, código}
                tela.txtCodigo.Text = c
                Tecla(tela.txtCodigo, Keys.Enter)
            Next
            tela.txtQtde.Text = "3"
            tela.cmdTransferir.PerformClick()
            avisos = janelas.Textos
        End Using
        Assert.Contains("Produto não localizado.", avisos)
        Assert.Equal(3.0, CDbl(Executar(ConnectionString, "select saídas from produtos where estoque_codigo = ?", código)))
        Assert.Equal(3.0, CDbl(Executar(conexãoLoja2, "select entradas from produtos where estoque_codigo = ?", código)))
    End Sub

    ' F7: this machine, the host the shipped estoque.ini names ([Conexao] HostPing), answers the ping;
    ' a name that does not resolve is no reply (-1).
    <Fact>
    Public Sub LatênciaDoServidor()
        Assert.InRange(New FrmPrincipal().MedirPing("127.0.0.1"), 0L, 3000L)
        Assert.Equal(-1L, New FrmPrincipal().MedirPing("semservidor.invalid"))
    End Sub

    ' F8: an entry (C) and an exit (D) of the day make the day's balance.
    <Fact>
    Public Sub LançamentosFazemOSaldoDoDia()
        Using tela As New Lançamentos
            tela.Show()
            tela.dtData.Value = New Date(2001, 2, 3).AddDays(New Random().Next(0, 3000))
            tela.txtDescrição.Text = "Suprimento" : tela.txtValor.Text = "50,00" : tela.cmdGravar.PerformClick()
            tela.cboTipo.SelectedIndex = 1
            tela.txtDescrição.Text = "Cafe" : tela.txtValor.Text = "7,50" : tela.cmdGravar.PerformClick()
            Assert.Equal(2, tela.DataGridViewLançamentos.Rows.Count)
            Assert.Equal("Saldo do dia R$ 42,50", tela.lblSaldo.Text)
        End Using
        ' "Lançtos" of the Caixa program shows this screen (its default instance), which shows the day's balance.
        Using New Avisos("Lançamentos")
            Clique(CType(Padrão("Caixa"), Caixa).btnLançamentos)
        End Using
        Assert.StartsWith("Saldo do dia R$ ", CType(Padrão("Lançamentos"), Lançamentos).lblSaldo.Text)
    End Sub

    ' F12: the settings screen writes what is changed back to estoque.ini.
    <Fact>
    Public Sub ConfiguraçãoGravadaNoIni()
        Dim ini = App_Path() & "estoque.ini"
        Dim antes = IO.File.ReadAllBytes(ini)
        Try
            Using tela As New FrmConfigurarINI
                tela.Show()
                tela.txtNCMpadrão.Text = "21069090"
                tela.CheckOffLine.Checked = True
                tela.Button1.PerformClick()
            End Using
            Assert.Equal("21069090", Fu_le_Meuini("PDV", "NCMPadrao", 20))
            Assert.Equal("S", Fu_le_Meuini("PDV", "UtilizarOFFLine", 3).Trim)
        Finally
            IO.File.WriteAllBytes(ini, antes)
        End Try
    End Sub

    ' Config (frmConfigCaixa): "Visualizar pedido", which cGravaDados writes under "VisualizarPedido ", is read back after each save.
    <Fact>
    Public Sub ConfigDoCaixaGravadaDuasVezes()
        ArquivoIni = App_Path() & "\estoque.ini"
        Dim antes = IO.File.ReadAllBytes(ArquivoIni)
        Try
            Using janelas As New Avisos
                For Each visualizar In {True, False}
                    Dim tela = CType(Padrão("frmConfigCaixa"), frmConfigCaixa)
                    tela.Show()
                    tela.chkVisualizaPedImpresso.Checked = visualizar
                    tela.cmdGravar.PerformClick()
                    Assert.Equal(If(visualizar, "S", "N"), Fu_le_Meuini("Caixa", "VisualizarPedido", 3).Trim)
                Next
            End Using
        Finally
            IO.File.WriteAllBytes(ArquivoIni, antes)
        End Try
    End Sub

    ' An amount typed in "Outros" is counted at once: received and change follow it.
    <Fact>
    Public Sub OutrosRecalculaTroco()
        Using tela As New FrmRecebimento
            tela.Show()
            tela.TxtTotal.Text = "11,00"
            tela.TxtDinheiro.Text = "0,00"
            tela.TxtOutros.Text = "15,00"
            Assert.Equal(15D, CDec(tela.TxtRecebido.Text))
            Assert.Equal(4D, CDec(tela.txtTroco.Text))
            ' Up from an emptied cash field counts it as zero.
            tela.TxtDinheiro.Text = ""
            Tecla(tela.TxtDinheiro, Keys.Up)
            Assert.Equal(15D, CDec(tela.TxtRecebido.Text))
        End Using
    End Sub
End Class
