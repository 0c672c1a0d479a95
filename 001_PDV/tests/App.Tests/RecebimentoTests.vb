Imports Pdv

' FrmRecebimento (F9 of the order explorer): F5 confirms the payment of the order in NúmeroDoPedido.
<SobAvisos>
Public Class RecebimentoTests
    Shared Sub New()
        AbrirBancos()
        ' Other tests rewrite estoque.ini; the stock goes out unless [PDV]AtualizarEstoque=N.
        EscreveIni("PDV", "AtualizarEstoque", "S")
    End Sub

    ' An order of 2 x 5,50 whose header the sale screen writes; returns its number.
    Private Shared Function NovoPedido() As String
        Dim número = CStr(New Random().Next(100000, 999999))
        Executar(ConnectionString, "insert into produtos (estoque_codigo, estoque_descrição, estoque_tabela, saídas) values (?, 'CAFE', 5.5, 0)", "R" & número)
        Executar(ConnectionString, "insert into pedidos (número, lançamento, produto, qte, valor, data) values (?, 1, ?, 2, 5.5, ?)", CInt(número), "R" & número, Today)
        Call New FrmPrincipal().GravarHeaderDoPedido(número)
        Return número
    End Function

    Private Shared Sub Receber(número As String, dinheiro As String, débito As String)
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
        NúmeroDoPedido = número
        Using tela As New FrmRecebimento
            tela.Show()
            tela.TxtTotal.Text = "11,00"
            tela.TxtDinheiro.Text = dinheiro
            tela.TxtCartãoDebito.Text = débito
            tela.Button1.PerformClick()
        End Using
    End Sub

    ' Cash 20,00 for 11,00: the cash row holds 11,00 (20,00 less 9,00 change), the order is received, its stock goes out.
    <Fact>
    Public Sub TrocoSaiDoDinheiro()
        Dim número = NovoPedido()
        Receber(número, "20,00", "0,00")
        Assert.Equal(11D, CDec(Executar(ConnectionString, "select Valor from caixa where documento = ? and Recebimento = 'Dinheiro'", número)))
        Assert.Equal("1", CStr(Executar(ConnectionString, "select status from pedidos where número = ? and lançamento = 0", CInt(número))))
        Assert.Equal(2.0, CDbl(Executar(ConnectionString, "select saídas from produtos where estoque_codigo = ?", "R" & número)))
    End Sub

    ' Change can only come out of cash: 1,00 cash and 20,00 debit for 11,00 is refused and nothing is written.
    <Fact>
    Public Sub TrocoMaiorQueODinheiroÉRecusado()
        Dim número = NovoPedido()
        Receber(número, "1,00", "20,00")
        Assert.Equal(0, CInt(Executar(ConnectionString, "select count(*) from caixa where documento = ?", número)))
        Assert.Equal("0", CStr(Executar(ConnectionString, "select status from pedidos where número = ? and lançamento = 0", CInt(número))))
    End Sub

    ' F12 (Finalizar) ends the dialog the order explorer opened, and the explorer is enabled again (hiding the
    ' dialog left it disabled under Mono); the second tick ends both forms whatever happened.
    <Fact>
    Public Sub FinalizarDevolveOExplorador()
        Dim habilitado As Boolean, toques = 0
        Using explorador As New Windows.Forms.Form, tela As New FrmRecebimento, relógio As New Windows.Forms.Timer With {.Interval = 300}
            AddHandler explorador.Shown, Sub()
                                             tela.ShowDialog()
                                             habilitado = explorador.Enabled
                                         End Sub
            AddHandler relógio.Tick, Sub()
                                         toques += 1
                                         If toques = 1 Then Tecla(tela, Windows.Forms.Keys.F12) Else tela.Dispose() : explorador.Dispose()
                                     End Sub
            relógio.Start()
            explorador.ShowDialog()
        End Using
        Assert.True(habilitado)
    End Sub
End Class
