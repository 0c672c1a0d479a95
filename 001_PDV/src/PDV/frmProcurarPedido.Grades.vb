Namespace Pdv
Partial Public Class frmProcurarPedido
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lists keyed orders in the date range, or per-product totals when the summary radio is
    ''' checked, and hands the query to CarregaDataGridviewPedido through the shared Sql field.
    ''' Conexao is closed in the Finally block, so the early Exit Sub still restores the cursor and
    ''' closes it.
    ''' </summary>
    Sub chamaDataGridViewSAT() 'POSTAR OS PEDIDOS SAT

        ' A new connection is built only when Conexao is closed; one that is already open is
        ' reused as it stands.
        If Conexao.State = ConnectionState.Closed Then
            Conexao = New OleDb.OleDbConnection(PdvModulo.ConnectionString)
            Conexao.Open()
        End If
        Try

        ' The range check runs only when the filter choice is "Data". Other choices go on with
        ' whatever the two date boxes hold. Converting box text to Date throws if the text cannot
        ' be read in the current culture.
        If cboxFiltroClass.Text = "Data" Then
            Dim DataIni As Date = dtDataInicialFiltro.Text
            Dim DataFim As Date = dtDataFinalFiltro.Text

            If DataIni > DataFim Then
                MsgBox("Data Inicial Maior que a Final", MsgBoxStyle.Information, "Garmevio")
                Exit Sub
            End If

        End If

        Me.Cursor = Cursors.WaitCursor

        ' ChamaFiltro rebuilds ClassifiPedido from the filter box, date range and status. The
        ' summary query appends it, while the listing below uses only its own date range and key
        ' condition.
        ChamaFiltro()

        ' FiltroCliente is a shared field. Setting it here also affects later methods that append
        ' it without setting it, such as chamaDataGridComandasAberto.
        FiltroCliente = " And clientes.Codigocliente = pedidos.cliente "

        If RadioResumo.Checked = True Then


            ' The clientes table is joined only for a "Nome Cliente" filter, since only then does
            ' ClassifiPedido refer to clientes.razaosocial. FiltroCliente supplies the join
            ' condition in that case.
            Sql = "  Select sum(qte) As Qtde,format(sum(valor*qte),'0.00') as Valor,produto,descrição  from pedidos " & If(cboxFiltroClass.Text = "Nome Cliente", ", clientes ", "")
            ' Dates go into # literals as MM/dd/yyyy, which the OleDb database reads month first
            ' whatever the display culture.
            Sql = Sql & " where   Pedidos.data >=#" & Format(CDate(dtDataInicialFiltro.Text), ("MM/dd/yyyy")) & "# and Pedidos.data <= #" & Format(CDate(dtDataFinalFiltro.Text), ("MM/dd/yyyy")) & "# " & If(cboxFiltroClass.Text = "Nome Cliente", FiltroCliente, "")
            Sql = Sql & " and lançamento >0 " & ClassifiPedido & "  group by produto,descrição "

        Else
            Sql = "SELECT  pedidos.número As Pedido, clientes.razaosocial As Cliente, pedidos.cliente As Código, "
            ' Aliases must match the names CarregaDataGridviewPedido reads for the checked radio
            ' button, such as Valor, Data, Chave and Obs. Valor comes back as text formatted with
            ' group separators, not as a number.
            Sql = Sql & " format(pedidos.valor,'###,##0.00') As [Valor], pedidos.data As [Data] ,SeuPedido as [Pedido Cliente], TipoPedido,NumNota as Cupom,Obs,Comanda,Chave,NumNota,FaturaEmissão,Motivo "
            ' The join between Pedidos and clientes comes only from FiltroCliente, appended below.
            Sql = Sql & " FROM Pedidos, clientes "
            Sql = Sql & " where   chave <> '' and "
            ' Rows are sorted by NumNota ascending. The SAT branch of CarregaDataGridviewPedido
            ' compares each row's number with the one expected from the row before, so this order
            ' decides which gaps it reports.
            Sql = Sql & "    pedidos.lançamento = 0 " & FiltroCliente & "    and  Pedidos.data >=#" & Format(CDate(dtDataInicialFiltro.Text), ("MM/dd/yyyy")) & "# and Pedidos.data <= #" & Format(CDate(dtDataFinalFiltro.Text), ("MM/dd/yyyy")) & "#   order by numnota asc "

        End If

        ' Sql and Conexao must both be set before this call, since CarregaDataGridviewPedido reads
        ' them as shared fields.
        CarregaDataGridviewPedido()

        Finally
        ' Runs on every exit, including the early one after the date check.
        Me.Cursor = Cursors.Default

        If Conexao.State = ConnectionState.Open Then
            Conexao.Close()
        End If
        End Try

    End Sub
    ''' <summary>
    ''' Lists up to ComboFiltro rows whose comanda is not empty and whose flag is '0', newest order
    ''' number first.
    ''' </summary>
    Sub chamaDataGridComandasAberto() 'MOSTRA COMANDAS EM ABERTO

        If Conexao.State = ConnectionState.Closed Then
            Conexao = New OleDb.OleDbConnection(PdvModulo.ConnectionString)
            Conexao.Open()
        End If

        If cboxFiltroClass.Text = "Data" Then
            Dim DataIni As Date = dtDataInicialFiltro.Text
            Dim DataFim As Date = dtDataFinalFiltro.Text

            If DataIni > DataFim Then
                MsgBox("Data Inicial Maior que a Final", MsgBoxStyle.Information, "Garmevio")
                Exit Sub
            End If

        End If

        Me.Cursor = Cursors.WaitCursor

        ChamaFiltro()

        ' CInt throws on non-numeric ComboFiltro text. The invariant culture keeps the number free
        ' of separators, so "50" gives "Select top 50".
        Sql = "Select top " & CInt(ComboFiltro.Text).ToString(Globalization.CultureInfo.InvariantCulture) & " pedidos.número As Pedido, clientes.razaosocial As Cliente, pedidos.cliente As Código, "
        Sql = Sql & " format(pedidos.valor,'###,##0.00') As [Valor], pedidos.data As [Data] ,Comanda ,Obs,seupedido as [Pedido Cliente],NumNota as Nota,Flag,chave "
        Sql = Sql & " FROM Pedidos, clientes "
        ' FiltroCliente is not set in this method, so it appends whatever an earlier call left.
        ' ClassifiPedido adds the text filter, the date range and, by default, the exclusion of
        ' "Agrupa Retira" rows. The vbTab is only whitespace in the SQL.
        Sql = Sql & "WHERE        pedidos.lançamento = 0 and comanda <>'' and flag='0' " & vbTab & "and pedidos.cliente=clientes.codigocliente " & FiltroCliente & " " & (ClassifiPedido) & " order by número desc "
        CarregaDataGridviewPedido()

        Me.Cursor = Cursors.Default

        If Conexao.State = ConnectionState.Open Then
            Conexao.Close()
        End If

    End Sub

    ''' <summary>
    ''' Pairs each order with cash entries whose Documento, converted by Int, equals the order
    ''' number, and shows both values and their difference. For example, order 120.00 against cash
    ''' 100.00 gives Diferença 20.00.
    ''' </summary>
    Sub chamaDataGridPedidosRecebidos() 'EXTRATO PEDIDOS RECEBIDOS

        If Conexao.State = ConnectionState.Closed Then
            Conexao = New OleDb.OleDbConnection(PdvModulo.ConnectionString)
            Conexao.Open()
        End If

        If cboxFiltroClass.Text = "Data" Then
            Dim DataIni As Date = dtDataInicialFiltro.Text
            Dim DataFim As Date = dtDataFinalFiltro.Text

            If DataIni > DataFim Then
                MsgBox("Data Inicial Maior que a Final", MsgBoxStyle.Information, "Garmevio")
                Exit Sub
            End If

        End If

        Me.Cursor = Cursors.WaitCursor

        ' ChamaFiltro runs, but ClassifiPedido is not appended to this query, so only the date
        ' range and lançamento = 0 restrict it.
        ChamaFiltro()

        ' The aliases match the columns sized in the PedidosRecebidos branch of
        ' CarregaDataGridviewPedido. An order appears once per matching cash row, so an order with
        ' two cash entries shows twice.
        Sql = "select p.Número as Pedido,p.valor as Valor_Pedido,c.documento as Documento,c.valor as Valor_Caixa,c.pedidos as Pedidos, p.data as [Data],p.valor - c.valor as Diferença,p.chave from pedidos p ,caixa c where p.número=int(c.documento) and "
        Sql = Sql & " p.data  >=#" & Format(CDate(dtDataInicialFiltro.Text), ("MM/dd/yyyy")) & "# and P.data <= #" & Format(CDate(dtDataFinalFiltro.Text), ("MM/dd/yyyy")) & "# and   p.lançamento =0 "
        Sql = Sql & " order by número desc "

        CarregaDataGridviewPedido()

        Me.Cursor = Cursors.Default

        If Conexao.State = ConnectionState.Open Then
            Conexao.Close()
        End If

    End Sub
    ''' <summary>
    ''' Same shape as chamaDataGridViewSAT but limited to negative valor. It gives product totals
    ''' for the summary, otherwise one row per order, newest first.
    ''' </summary>
    Sub chamaDataGridPedidosDevolvidos() 'EXTRATO PEDIDOS DEVOLVIDOS

        If Conexao.State = ConnectionState.Closed Then
            Conexao = New OleDb.OleDbConnection(PdvModulo.ConnectionString)
            Conexao.Open()
        End If

        If cboxFiltroClass.Text = "Data" Then
            Dim DataIni As Date = dtDataInicialFiltro.Text
            Dim DataFim As Date = dtDataFinalFiltro.Text

            If DataIni > DataFim Then
                MsgBox("Data Inicial Maior que a Final", MsgBoxStyle.Information, "Garmevio")
                Exit Sub
            End If

        End If

        Me.Cursor = Cursors.WaitCursor

        ChamaFiltro()

        FiltroCliente = " and clientes.Codigocliente = pedidos.cliente "

        If RadioResumo.Checked = True Then


            Sql = "  select sum(qte) as Qtde,format(sum(valor*qte),'0.00') as Valor,produto,descrição  from pedidos " & If(cboxFiltroClass.Text = "Nome Cliente", ", clientes ", "")
            ' For the summary, only lines with lançamento above zero and negative valor are
            ' grouped. format turns each group's sum of valor times qte into text with two
            ' decimals.
            Sql = Sql & " where   Pedidos.data >=#" & Format(CDate(dtDataInicialFiltro.Text), ("MM/dd/yyyy")) & "# and Pedidos.data <= #" & Format(CDate(dtDataFinalFiltro.Text), ("MM/dd/yyyy")) & "# and valor <0 " & If(cboxFiltroClass.Text = "Nome Cliente", FiltroCliente, "")
            Sql = Sql & " and lançamento >0 " & ClassifiPedido & "  group by produto,descrição "

        Else
            Sql = "SELECT  pedidos.número As Pedido, clientes.razaosocial As Cliente, pedidos.cliente As Código, "
            Sql = Sql & " format(pedidos.valor,'###,##0.00') As [Valor], pedidos.data As [Data] ,SeuPedido as [Pedido Cliente], TipoPedido,NumNota as Cupom,Obs,Comanda,Chave "
            Sql = Sql & " FROM Pedidos, clientes "
            Sql = Sql & " where   "
            ' The listing omits ClassifiPedido, so text and status filters do not apply here.
            Sql = Sql & "    pedidos.lançamento = 0 " & FiltroCliente & "    and  Pedidos.data >=#" & Format(CDate(dtDataInicialFiltro.Text), ("MM/dd/yyyy")) & "# and Pedidos.data <= #" & Format(CDate(dtDataFinalFiltro.Text), ("MM/dd/yyyy")) & "# and valor<0  order by número desc "

        End If

        CarregaDataGridviewPedido()

        Me.Cursor = Cursors.Default

        If Conexao.State = ConnectionState.Open Then
            Conexao.Close()
        End If

    End Sub
    ''' <summary>
    ''' Builds the cash statement for the date range and binds it directly, without
    ''' CarregaDataGridviewPedido. It then sums valor into labels by the kind of entry named in
    ''' Recebimento.
    ''' </summary>
    Sub chamaDataGridViewCaixa() 'EXTRATO DO CAIXA

        If Conexao.State = ConnectionState.Closed Then
            Conexao = New OleDb.OleDbConnection(PdvModulo.ConnectionString)
            Conexao.Open()
        End If
        Try

        If cboxFiltroClass.Text = "Data" Then
            Dim DataIni As Date = dtDataInicialFiltro.Text
            Dim DataFim As Date = dtDataFinalFiltro.Text

            If DataIni > DataFim Then
                MsgBox("Data Inicial Maior que a Final", MsgBoxStyle.Information, "Garmevio")
                Exit Sub
            End If

        End If

        Me.Cursor = Cursors.WaitCursor

        If TipoBcoDados = "SQL" Then

            ' For SQL the dates pass through ConverteDataSQL as quoted strings, and convert style
            ' 103 returns Data as dd/mm/yyyy text.
            Sql = "Select Documento, DC,convert(char,Data,103)as Data,Recebimento,valor,pedidos,lançamento  From caixa where data >='" & ConverteDataSQL(dtDataInicialFiltro.Text) & "' and data <='" & ConverteDataSQL(dtDataFinalFiltro.Text) & "'  "

        Else

            ' Otherwise the box text is sliced by position, assuming dd/MM/yyyy. Characters 7 to
            ' 10, 4 to 5 and 1 to 2 become yyyy/MM/dd inside # literals, so text in any other
            ' layout gives a wrong or invalid literal.
            Sql = "Select Documento, DC,data,Recebimento,valor,pedidos,lançamento  From caixa where data >=#" & Mid((dtDataInicialFiltro.Text), 7, 4) & "/" & Mid((dtDataInicialFiltro.Text), 4, 2) & "/" & Mid((dtDataInicialFiltro.Text), 1, 2) & "# and data <=#" & Mid((dtDataFinalFiltro.Text), 7, 4) & "/" & Mid((dtDataFinalFiltro.Text), 4, 2) & "/" & Mid((dtDataFinalFiltro.Text), 1, 2) & "#   "

        End If

        ' The choice is compared in upper case, so only these three payment names add a condition.
        ' Any other text, including "Data", lists all entries.
        Select Case cboxFiltroClass.Text.ToUpper

            Case "DINHEIRO"
                Sql = Sql & " and recebimento='Dinheiro' "
            Case "CARTÃO DÉBITO"
                Sql = Sql & " and recebimento='Cartão Débito' "
            Case "CARTÃO CRÉDITO"
                Sql = Sql & " and recebimento='Cartão Crédito' "

        End Select

        Sql = Sql & " order By LANÇAMENTO asc "

        ' Clearing DataSource first drops the previous table's columns before the new one binds.
        DataGridProcuraPed.DataSource = Nothing
        da = New OleDb.OleDbDataAdapter(Sql, Conexao)
        ds = New DataSet
        da.Fill(ds, "caixa")
        DataGridProcuraPed.DataSource = ds.Tables("caixa")
        'BORDA
        Dim row As DataGridViewRow
        row = DataGridProcuraPed.RowTemplate
        row.Height = 20               ' Or whatever you desire .
        row.MinimumHeight = 20
        DataGridProcuraPed.GridColor = Color.Red
        DataGridProcuraPed.CellBorderStyle = DataGridViewCellBorderStyle.None
        DataGridProcuraPed.BackgroundColor = Color.LightGray
        DataGridProcuraPed.DefaultCellStyle.SelectionBackColor = Color.Green
        DataGridProcuraPed.DefaultCellStyle.SelectionForeColor = Color.Yellow
        DataGridProcuraPed.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        DataGridProcuraPed.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        DataGridProcuraPed.AllowUserToResizeColumns = False
        DataGridProcuraPed.RowsDefaultCellStyle.BackColor = Color.Bisque
        DataGridProcuraPed.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        ' Columns are sized by position, which follows the select list: Documento, DC, Data,
        ' Recebimento, valor.
        DataGridProcuraPed.Columns(0).Width = 80
        DataGridProcuraPed.Columns(1).Width = 60

        DataGridProcuraPed.Columns(2).Width = 100
        DataGridProcuraPed.Columns(3).Width = 300

        'coluna valor
        DataGridProcuraPed.Columns(4).DefaultCellStyle.Format = "N2"
        ' valor is numeric in this query, so the N2 format takes effect.
        DataGridProcuraPed.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        'Código para somar o Total

        Dim TotalVenda As Decimal = 0
        Dim TotalDevol As Decimal = 0
        Dim TotalFechamento As Decimal = 0
        Dim TotalPendente As Decimal = 0
        ' ws_sangria and SaldoInicial are shared fields, zeroed before each sum.
        ws_sangria = 0
        SaldoInicial = 0

        For Each Registro As DataGridViewRow In DataGridProcuraPed.Rows

            ' A null valor is left out of every total and reported by document number.
            If IsDBNull(DataGridProcuraPed.Rows(Registro.Index).Cells("valor").Value) = False Then

                ' The tests run in order and the first match wins, with case-sensitive Contains. A
                ' DBNull Recebimento becomes an empty string and is classed by the sign of valor.
                If DataGridProcuraPed.Rows(Registro.Index).Cells("Recebimento").Value.ToString.Contains("PENDENTE") Then

                    TotalPendente = TotalPendente + DataGridProcuraPed.Rows(Registro.Index).Cells("valor").Value

                ElseIf DataGridProcuraPed.Rows(Registro.Index).Cells("Recebimento").Value.ToString.Contains("Sangria") Then

                    ws_sangria = ws_sangria + DataGridProcuraPed.Rows(Registro.Index).Cells("valor").Value

                ElseIf DataGridProcuraPed.Rows(Registro.Index).Cells("Recebimento").Value.ToString = "Saldo Inicial" Then

                    ' "Saldo Inicial" must match the whole text, unlike the other tests, which
                    ' match substrings.
                    SaldoInicial = SaldoInicial + DataGridProcuraPed.Rows(Registro.Index).Cells("valor").Value
                ElseIf DataGridProcuraPed.Rows(Registro.Index).Cells("Recebimento").Value.ToString.Contains("Fechamento") Then
                    TotalFechamento = TotalFechamento + DataGridProcuraPed.Rows(Registro.Index).Cells("valor").Value


                ElseIf DataGridProcuraPed.Rows(Registro.Index).Cells("valor").Value > 0 Then
                    ' Entries that match no text test count as sales when positive, otherwise as
                    ' returns.
                    TotalVenda = TotalVenda + DataGridProcuraPed.Rows(Registro.Index).Cells("valor").Value
                Else
                    TotalDevol = TotalDevol + DataGridProcuraPed.Rows(Registro.Index).Cells("valor").Value
                End If


            Else
                MsgBox("Verificar valor do pedido " & DataGridProcuraPed.Rows(Registro.Index).Cells("documento").Value.ToString)

            End If

        Next

        Label9.Text = ("Vendas R$ " & FormatNumber(TotalVenda, 2))
        Label11.Text = ("Devoluções R$ " & FormatNumber(TotalDevol, 2))
        ' For example, opening balance 100, sales 500, returns -30 and withdrawals 50 give Total
        ' Recebido 570 and Sdo Caixa 520.
        Label12.Text = ("Total Recebido R$ " & FormatNumber(SaldoInicial + TotalVenda + TotalDevol, 2))
        ' LblRetira is reused in this listing to show the opening balance.
        LblRetira.Text = ("Saldo Inicial R$ " & FormatNumber(SaldoInicial, 2))
        LblSangria.Text = ("Sangrias R$ " & FormatNumber(ws_sangria, 2))
        LblSdoCaixa.Text = ("Sdo Caixa R$ " & FormatNumber(SaldoInicial + TotalVenda + TotalDevol - ws_sangria, 2))

        Finally
        Me.Cursor = Cursors.Default

        If Conexao.State = ConnectionState.Open Then
            Conexao.Close()
        End If
        End Try


    End Sub
    ''' <summary>
    ''' Sums qte by description for lines with lançamento above zero in the date range, slicing the
    ''' date text as chamaDataGridViewCaixa does. ChamaFiltro is not called, so text and status
    ''' filters play no part.
    ''' </summary>
    Sub chamaDataGridViewProdutos() 'CARREGA GRID COM DE PRODUTOS

        If Conexao.State = ConnectionState.Closed Then
            Conexao = New OleDb.OleDbConnection(PdvModulo.ConnectionString)
            Conexao.Open()
        End If

        If cboxFiltroClass.Text = "Data" Then
            Dim DataIni As Date = dtDataInicialFiltro.Text
            Dim DataFim As Date = dtDataFinalFiltro.Text

            If DataIni > DataFim Then
                MsgBox("Data Inicial Maior que a Final", MsgBoxStyle.Information, "Garmevio")
                Exit Sub
            End If

        End If

        Me.Cursor = Cursors.WaitCursor


        Sql = "select  descrição,sum(qte) as Qtde from pedidos where data >=#" & Mid((dtDataInicialFiltro.Text), 7, 4) & "/" & Mid((dtDataInicialFiltro.Text), 4, 2) & "/" & Mid((dtDataInicialFiltro.Text), 1, 2) & "# and data <=#" & Mid((dtDataFinalFiltro.Text), 7, 4) & "/" & Mid((dtDataFinalFiltro.Text), 4, 2) & "/" & Mid((dtDataFinalFiltro.Text), 1, 2) & "#  and lançamento >0 group by descrição  "

        DataGridProcuraPed.DataSource = Nothing
        da = New OleDb.OleDbDataAdapter(Sql, Conexao)
        ds = New DataSet
        da.Fill(ds, "pedidos")
        DataGridProcuraPed.DataSource = ds.Tables("pedidos")

        'BORDA
        Dim row As DataGridViewRow
        row = DataGridProcuraPed.RowTemplate
        row.Height = 20               ' Or whatever you desire .
        row.MinimumHeight = 20
        DataGridProcuraPed.GridColor = Color.Red
        DataGridProcuraPed.CellBorderStyle = DataGridViewCellBorderStyle.None
        DataGridProcuraPed.BackgroundColor = Color.LightGray
        DataGridProcuraPed.DefaultCellStyle.SelectionBackColor = Color.Green
        DataGridProcuraPed.DefaultCellStyle.SelectionForeColor = Color.Yellow
        DataGridProcuraPed.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        DataGridProcuraPed.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        DataGridProcuraPed.AllowUserToResizeColumns = False
        DataGridProcuraPed.RowsDefaultCellStyle.BackColor = Color.Bisque
        DataGridProcuraPed.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        DataGridProcuraPed.Columns(0).Width = 200
        DataGridProcuraPed.Columns(1).Width = 60

        Me.Cursor = Cursors.Default

        If Conexao.State = ConnectionState.Open Then
            Conexao.Close()
        End If

    End Sub

    ''' <summary>
    ''' Builds ClassifiPedido, the shared WHERE fragment that order queries append, from the filter
    ''' choice, typed text, date range and status box.
    ''' </summary>
    Sub ChamaFiltro()
        ' The default excludes "Agrupa Retira" rows. Every case below replaces it, so the
        ' exclusion holds only for choices not listed, such as "Data" or "Vendedor".
        ClassifiPedido = " And obs Not Like '%Agrupa Retira%' "

        Select Case cboxFiltroClass.Text

            Case "Pedido"
                ' Single quotes in the typed text are doubled so they stay inside the SQL literal.
                ' Most choices match anywhere in the field with %, while "Pedido do Cliente" needs
                ' an exact match.
                ClassifiPedido = " and Pedidos.número like '%" & txtFiltroProcura.Text.Replace("'", "''") & "%' "

            Case "Nome Cliente"
                ClassifiPedido = " and clientes.razaosocial like '%" & txtFiltroProcura.Text.Replace("'", "''") & "%'   "

            Case "Código Cliente"
                ClassifiPedido = " and pedidos.cliente like '%" & txtFiltroProcura.Text.Replace("'", "''") & "%'  "

            Case "Tipo"
                ClassifiPedido = " and Pedidos.tipopedido like '%" & txtFiltroProcura.Text.Replace("'", "''") & "%'   "

            Case "Pedido do Cliente"
                ClassifiPedido = " and pedidos.seupedido = '" & txtFiltroProcura.Text.Replace("'", "''") & "'   "

            Case "Nota Fiscal"
                ClassifiPedido = " and pedidos.numnota like '%" & txtFiltroProcura.Text.Replace("'", "''") & "%' "

            Case "Faturados"
                ' "Faturados" is the reverse of the default and keeps only "Agrupa Retira" rows.
                ClassifiPedido = " and pedidos.obs like '%Agrupa Retira%' "

        End Select


        ' The date range is added for every choice. SQL gets quoted strings and the other database
        ' gets # literals, both month first.
        If TipoBcoDados = "SQL" Then

            ClassifiPedido = ClassifiPedido & "  and Pedidos.data >='" & Format(CDate(dtDataInicialFiltro.Text), ("MM/dd/yyyy")) & "' and Pedidos.data <= '" & Format(CDate(dtDataFinalFiltro.Text), ("MM/dd/yyyy")) & "' "

        Else

            ClassifiPedido = ClassifiPedido & "  and Pedidos.data >=#" & Format(CDate(dtDataInicialFiltro.Text), ("MM/dd/yyyy")) & "# and Pedidos.data <= #" & Format(CDate(dtDataFinalFiltro.Text), ("MM/dd/yyyy")) & "# "

        End If

        ' The test is on the displayed text, but the value added is SelectedValue rather than that
        ' text.
        If ComboStatus.Text <> "" Then
            ClassifiPedido = ClassifiPedido & " and Pedidos.statuspedido = '" & ComboStatus.SelectedValue & "'   "
        End If

    End Sub


End Class
End Namespace
