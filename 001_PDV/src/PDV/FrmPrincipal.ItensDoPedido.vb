' Keeps the items of the current order in this form in step with the "pedidos" table: it loads the
' item rows into the grid, totals them, deletes single items and rewrites order-level data. Each
' database method builds its SQL text from the shared fields NúmeroDoPedido, lançamento and
' CodVendedor, opens a new OleDb connection in the shared Conexao field from ConnectionString, and
' closes it afterward. AbreBancodeDados must run first, because it builds ConnectionString and the
' other connection strings. Item rows have lançamento above 0, which is why the queries filter on
' that value, while lançamento 0 is deleted separately when an order is emptied. A key handler
' maps function keys to the form's dialogs and actions, several of them only when TipoTerminal is
' "CAIXA".
Imports System.Data.OleDb
Imports Pdv.BLL
Imports Pdv.Model
Imports System.Data
Imports System.Math

Namespace Pdv
Partial Public Class FrmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the vendedor column to CodVendedor on every row of the current order, since the WHERE
    ''' clause filters only on número and not on lançamento. A failure is shown and written to
    ''' LOGPDV.dat, and the connection is closed on both paths.
    ''' </summary>
    Private Sub RegravarItensVendedor()
        MySql = " update pedidos set vendedor=" & CodVendedor & " where número =" & NúmeroDoPedido
        ' Abrir conexão com o banco de dados
        Conexao = New OleDbConnection(ConnectionString)
        If Conexao.State = 0 Then
            Conexao.Open()
        End If
        ' Objeto que representa um comando a ser executado em banco de dados
        Try
            cmd = New OleDbCommand(MySql, Conexao)
            cmd.CommandText = MySql
            ' Executando o comando em banco de dados
            cmd.ExecuteNonQuery()
            MeuLog.log(String.Format(Now() & " - PDV - alterado vendedor nos itens do pedido: " & MySql), App_Path() & "LOGPDV.dat")
        Catch ex As Exception
            MsgBox("Erro Regravando vendedor em Itens do Pedido: " & lançamento & " " & Err.Description)
            MeuLog.log(String.Format(Now() & " - PDV - Erro Regravando vendedor em Itens do Pedido: " & Err.Description & " " & MySql), App_Path() & "LOGPDV.dat")
        End Try
        Conexao.Close()

    End Sub

    Public Sub ExibirDatagrid()
        ' The database formats quantity, unit price and line total as text with two decimals, so
        ' the grid holds strings and RecalcularTotal converts them back with CDbl. The constant
        ' 'x' and '=' columns make each row read like "2,00 x 3,50 = 7,00".
        Sql = "Select número,lançamento as item,produto,Descrição, format(qte,'0.00') as Qtde,'x' as [x] ,format(valor,'0.00') as Unitário,'=' as [=],format(valor*qte,'0.00') as Total,descrição2 as complemento" _
              & " from pedidos where número =" & NúmeroDoPedido & " and lançamento >0 order by lançamento "

        ' Detaching the source first clears the old rows before the new DataSet is bound.
        DataGridViewItens.DataSource = Nothing

        Conexao = New OleDbConnection(ConnectionString)
        If Conexao.State = 0 Then
            Conexao.Open()
        End If

        Try
            da = New OleDbDataAdapter(Sql, Conexao)
            ds = New DataSet()
            da.Fill(ds, "Pedidos")
        Catch ex As Exception
            ' A read failure ends the whole application after the message, so the grid is never
            ' bound to a DataSet that failed to fill.
            MsgBox("Erro Durante Abertura de pedidos. " & Err.Description)
            End
        End Try
        Conexao.Close()

        DataGridViewItens.DataSource = ds.Tables("Pedidos")

        Dim rowTemplate1 As DataGridViewRow = Me.DataGridViewItens.RowTemplate
        rowTemplate1.Height = 20
        rowTemplate1.MinimumHeight = 20

        DataGridViewItens.GridColor = Color.Red
        DataGridViewItens.CellBorderStyle = DataGridViewCellBorderStyle.None
        DataGridViewItens.BackgroundColor = Color.LightGray
        DataGridViewItens.DefaultCellStyle.SelectionBackColor = Color.Green
        DataGridViewItens.DefaultCellStyle.SelectionForeColor = Color.Yellow
        DataGridViewItens.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        DataGridViewItens.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        DataGridViewItens.AllowUserToResizeColumns = False
        DataGridViewItens.RowsDefaultCellStyle.BackColor = Color.Bisque
        DataGridViewItens.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige
        DataGridViewItens.DefaultCellStyle.Font = New Font("Tahoma", 10)
        DataGridViewItens.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        DataGridViewItens.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        ' The order number column is hidden; it stays in the grid for the code.
        DataGridViewItens.Columns(0).Visible = False
        DataGridViewItens.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

        DataGridViewItens.Columns(1).Width = 30
        DataGridViewItens.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        DataGridViewItens.Columns(2).Width = 50
        DataGridViewItens.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        DataGridViewItens.Columns(3).Width = 340
        DataGridViewItens.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        DataGridViewItens.Columns(4).Width = 50
        DataGridViewItens.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridViewItens.Columns(5).Width = 20
        DataGridViewItens.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridViewItens.Columns(6).Width = 70
        DataGridViewItens.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridViewItens.Columns(7).Width = 20
        DataGridViewItens.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridViewItens.Columns(8).Width = 80
        DataGridViewItens.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGridViewItens.Columns(9).Width = 100

        ' Because rows are ordered by lançamento, the last row is the most recently added item,
        ' and the selection moves there.
        If DataGridViewItens.Rows.Count > 0 Then
            DataGridViewItens.CurrentCell = DataGridViewItens.Item(0, (DataGridViewItens.RowCount - 1))
        End If

        RecalcularTotal()

    End Sub

    ''' <summary>
    ''' Rebuilds TxtTotalPedido, UltimoValor and ws_DescontoTotal from the Total column of the grid,
    ''' without a database query. An empty grid returns at once and leaves the previous values as
    ''' they were.
    ''' </summary>
    Private Sub RecalcularTotal()
        If DataGridViewItens.Rows.Count = 0 Then
            Exit Sub
        End If

        ' Starting the text at 0 lets the CDbl on the first pass read zero before the first row is
        ' added.
        TxtTotalPedido.Text = 0
        ws_DescontoTotal = 0

        ' NumeroPedido is a row index here, not an order number.
        For NumeroPedido As Integer = 0 To DataGridViewItens.Rows.Count - 1

            If TipoBcoDados = "SQL" Then
                ' With TipoBcoDados "SQL" the code treats the formatted total as having a dot
                ' decimal separator and replaces it with a comma before conversion, so "7.50" is
                ' added as 7,50.
                TxtTotalPedido.Text = FormatNumber(CDbl(TxtTotalPedido.Text) + DataGridViewItens.Rows(NumeroPedido).Cells("total").Value.ToString.Replace(".", ","), 2)
            Else
                TxtTotalPedido.Text = FormatNumber((CDbl(TxtTotalPedido.Text) + DataGridViewItens.Rows(NumeroPedido).Cells("total").Value), 2)
            End If


            If TipoBcoDados = "SQL" Then
                ' After the loop UltimoValor holds the total of the last row; for rows of 7,00 and
                ' 3,50 the order total becomes 10,50 and UltimoValor 3,50.
                UltimoValor = FormatNumber(CDbl(DataGridViewItens.Rows(NumeroPedido).Cells("total").Value.replace(".", ",")), 2)
            Else
                UltimoValor = FormatNumber(CDbl(DataGridViewItens.Rows(NumeroPedido).Cells("total").Value), 2)
            End If

            ' ws_DescontoTotal adds up the negative line totals as a positive value. Example: -5,00
            ' gives 5,00.
            If CDbl(DataGridViewItens.Rows(NumeroPedido).Cells("total").Value) < 0 Then
                If TipoBcoDados = "SQL" Then
                    ws_DescontoTotal = FormatNumber(CDbl(ws_DescontoTotal) + DataGridViewItens.Rows(NumeroPedido).Cells("total").Value.ToString.Replace(".", ",") * -1, 2)
                Else
                    ws_DescontoTotal = FormatNumber(CDbl(ws_DescontoTotal) + CDbl(DataGridViewItens.Rows(NumeroPedido).Cells("total").Value) * -1, 2)
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Deletes the item lançto from the current order, but only when ConsultarPedidoItens finds the
    ''' order and the PermitirExcluirItens setting is not "N". It then queries the rows again and
    ''' either deletes the lançamento 0 row and resets the order fields, or recomputes the item
    ''' count, total and header through Recalcular_QteItens and RegravarHeader.
    ''' </summary>
    Public Sub ExcluirItemNoPedido(ByVal lançto As Integer)

        ListaDePedidos = OListaDePedidos.ConsultarPedidoItens(NúmeroDoPedido)
        If ListaDePedidos Is Nothing Then
            MsgBox("pedido não encontrado: " & NúmeroDoPedido, MsgBoxStyle.Critical)
            Exit Sub
        End If

        'verifica se pode excluir algum item: se o parametro for N então não permite:
        If Fu_le_Meuini("PDV", "PermitirExcluirItens", 3).ToUpper = "N" Then
            MsgBox("Exclusão de itens não permitida.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' exclui item no pedido 
        If TipoBcoDados = "SQL" Then
            ' The SQL branch omits the "*" after delete; the other branch keeps it.
            MySql = "delete  from pedidos where " _
                    & "número = " & NúmeroDoPedido & " and lançamento =" & lançto
        Else
            MySql = "delete * from pedidos where " _
                    & "número = " & NúmeroDoPedido & " and lançamento =" & lançto
        End If

        Conexao = New OleDbConnection(ConnectionString)
        If Conexao.State = 0 Then
            Conexao.Open()
        End If
        Try
            cmd = New OleDbCommand(MySql, Conexao)
            cmd.CommandText = MySql
            cmd.ExecuteNonQuery()
            MsgBox("Item Excluido.", MsgBoxStyle.Information)
            MeuLog.log(String.Format(Now() & " - PDV - Lançamento excluído: " & MySql), App_Path() & "LOGPDV.dat")
        Catch ex As Exception
            MsgBox("Erro Excluindo Item do Pedido: " & lançto & " " & Err.Description)
        End Try
        Conexao.Close()


        ' The list is read again after the delete so the decision below sees only the rows that
        ' remain.
        ListaDePedidos = OListaDePedidos.ConsultarPedidoItens(NúmeroDoPedido)
        If ListaDePedidos Is Nothing Then
            MsgBox("Item não encontrado.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' A single remaining row whose produto is "00000" is treated as an order with no items
        ' left, which sends control to deleting the lançamento 0 row.
        If (ListaDePedidos.Count = 1 And ListaDePedidos(0).produto = "00000") Then
            ' exclui header do pedido
            If TipoBcoDados = "SQL" Then
                MySql = "delete  from pedidos where " _
                   & "número = " & NúmeroDoPedido & " and lançamento =0 "
            Else
                MySql = "delete * from pedidos where " _
                       & "número = " & NúmeroDoPedido & " and lançamento =0 "
            End If


            Conexao = New OleDbConnection(ConnectionString)
            If Conexao.State = 0 Then
                Conexao.Open()
            End If
            Try
                cmd = New OleDbCommand(MySql, Conexao)
                cmd.CommandText = MySql
                cmd.ExecuteNonQuery()
                MeuLog.log(String.Format(Now() & " - PDV - Lançamento excluído: " & MySql), App_Path() & "LOGPDV.dat")
            Catch ex As Exception
                MsgBox("Erro Excluindo Header do Pedido: " & NúmeroDoPedido & " " & Err.Description)
            End Try
            Conexao.Close()
            ' Zeroing NúmeroDoPedido marks that no order is open; the F4 shortcut allows the order
            ' search only in that state.
            NúmeroDoPedido = 0
            lançamento = 0
            Itens = 0
            Label1.Text = ""
            TxtTotalPedido.Text = "0,00"
        Else
            Recalcular_QteItens()
            RegravarHeader()
        End If


        TxtCódigoProduto.Focus()

    End Sub

    ''' <summary>
    ''' Reads the first row of the empresa table in Empresa.mdb from the application folder and
    ''' derives every connection string from its bancodedados path. ConnectionString,
    ''' ConnectionStringMovto and ConnectionStringReceber all point at that file; SAT.mdb,
    ''' imposto.mdb and NFe01.mdb are taken from the same folder, and ConnectionStringOFF rejoins
    ''' folder and file name. If no row is found the strings keep their earlier values.
    ''' </summary>
    Public Sub AbreBancodeDados(ByVal Empresa As String)
        Dim AbreBD As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & App_Path() & "Empresa.mdb;User Id=admin;Password=;"
        Dim con As OleDbConnection = New OleDbConnection(AbreBD)
        con.Open()

        ' Objeto que representa um comando a ser executado em banco de dados 
        MySql = " select código,empresa,bancodedados from empresa"
        Try
            cmd = New OleDbCommand(MySql, con)
            ' CloseConnection makes closing the reader close con as well; the Finally block closes
            ' con when it is still open, as when the reader was never created.
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.Read Then
                CodEmpresa = (MyDR.Item("código"))
                BancoDeDados = MyDR.Item("bancodedados")
                ' Splits BancoDeDados into PastaSistema and NomeDoBancodeDados, which the SAT,
                ' imposto, NFe and OFF strings below need.
                VerificarNomeDoBancodeDados()
                MsgBox(PastaSistema)
                ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & BancoDeDados & ";User Id=admin;Password=;"

                ConnectionStringSAT = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "SAT.mdb;User Id=admin;Password=;"

                ConnectionStringImposto = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "imposto.mdb;User Id=admin;Password=;"

                ConnectionStringNFe = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "NFe01.mdb;User Id=admin;Password=;"

                ConnectionStringMovto = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & BancoDeDados & ";User Id=admin;Password=;"

                ConnectionStringReceber = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & BancoDeDados & ";User Id=admin;Password=;"
                ConnectionStringOFF = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & NomeDoBancodeDados & ";User Id=admin;Password=;"

            Else
                MsgBox("Erro Durante Leitura do Arquivo Empresa.mdb.", MsgBoxStyle.Information, "Catálogo de Produtos")
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
            MsgBox("Erro Durante Leitura da Tabela Empresa.", MsgBoxStyle.Critical)
        Finally
            If con.State = System.Data.ConnectionState.Open Then
                con.Close()
            End If
        End Try

        ' Dir returns an empty string when no file matches, so a missing database ends the program
        ' before any other method uses ConnectionString.
        If Dir(BancoDeDados) = "" Then
            MsgBox("Atenção! Banco de Dados: " & BancoDeDados & ", Não Encontrado.", MsgBoxStyle.Critical)
            End
        End If


    End Sub

    ''' <summary>
    ''' Walks BancoDeDados backwards to the last backslash: characters after it become
    ''' NomeDoBancodeDados, and everything up to and including it becomes PastaSistema. For
    ''' "C:\Dados\Loja.mdb" the loop stops at index 9, giving "Loja.mdb" and "C:\Dados\". With no
    ''' backslash the loop ends with Índice 0, so PastaSistema is empty and the whole path is the
    ''' name.
    ''' </summary>
    Private Sub VerificarNomeDoBancodeDados()
        Dim Índice As Integer
        NomeDoBancodeDados = ""
        PastaSistema = ""
        For Índice = BancoDeDados.Length To 1 Step -1
            If Mid(BancoDeDados, Índice, 1) = "\" Then
                Exit For
            End If
            NomeDoBancodeDados = Mid(BancoDeDados, Índice, 1) & NomeDoBancodeDados
        Next

        PastaSistema = Mid(BancoDeDados, 1, Índice)
    End Sub

    ' atualização OK, mostrando a quantidade de itens no cabeçalho do pedido
    Public Sub Recalcular_QteItens()

        ' The grid check only decides whether to query; the count and total come from the
        ' database, not from the grid rows. Two items of 2×3,50 and 1×1,00 give "2 Itens" and
        ' 8,00, and Itens keeps the count for the form.
        If DataGridViewItens.Rows.Count = 0 Then
            Exit Sub
        End If

        Conexao = New OleDbConnection(ConnectionString)
        If Conexao.State = 0 Then
            Conexao.Open()
        End If

        ' count(qte) counts item rows with a non-null qte, so it is the number of lines, not the
        ' sum of the quantities.
        MySql = " select count(qte) as Itens,sum(valor*qte) as total from pedidos where número = " & NúmeroDoPedido & " and lançamento >0 "

        cmd = New OleDbCommand(MySql, Conexao)
        Try
            MyDR2 = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR2.HasRows Then
                If MyDR2.Read Then
                    Itens = MyDR2.Item("itens")
                    Label1.Text = Itens & " Itens"
                    TxtTotalPedido.Text = FormatNumber(MyDR2.Item("total"), 2)
                End If
            End If

        Catch ex As Exception
            MsgBox("Erro Recalculando Quantidade de Itens. " & Err.Description, MsgBoxStyle.Critical)
        End Try
        Conexao.Close()
    End Sub

    Private Sub TxtCódigoProduto_TextChanged(sender As Object, e As EventArgs) Handles TxtCódigoProduto.TextChanged

    End Sub

    ' controla atalhos 
    Private Sub FrmPrincipal_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.F2 Then ' procura produtos
            procuraprodutos.Show()
        End If

        If e.KeyCode = Keys.F3 Then ' código do cliente
            FrmCodCliente.ShowDialog()
        End If

        ' The order search is refused while an order is open (NúmeroDoPedido above 0), so the
        ' current sale must be finished first.
        If e.KeyCode = Keys.F4 AndAlso TipoTerminal = "CAIXA" Then ' explora pedidos 
            If NúmeroDoPedido > 0 Then
                MsgBox("Operação não permitida, finalizar a venda.", MsgBoxStyle.Information)
                Exit Sub
            End If

            MeuLog.log(String.Format(Now() & " - PDV - Abrindo explorar pedidos"), App_Path() & "LOGPDV.dat")

            frmProcurarPedido.ShowDialog()
        End If

        If e.KeyCode = Keys.F5 AndAlso TipoTerminal = "CAIXA" Then ' explora clientes 
            ExplorarClientes.ShowDialog()
        End If

        If e.KeyCode = Keys.F6 AndAlso TipoTerminal = "CAIXA" Then ' sangria 
            FrmSangria.ShowDialog()
        End If

        If e.KeyCode = Keys.F7 Then
            VerificarVelocidade()
        End If

        If e.KeyCode = Keys.F8 AndAlso TipoTerminal = "CAIXA" Then ' lançamentos 
            Lançamentos.ShowDialog()
        End If

        If e.KeyCode = Keys.F10 Then ' exclui pedido 
            ExcluirPedido()
        End If

        ' Escape closes the program only when the grid has no items and the user answers Yes;
        ' EncerrarTela runs before End.
        If e.KeyCode = Keys.Escape Then ' executar sair somente se o datagrid estiver vazio. 
            If DataGridViewItens.Rows.Count = 0 Then

                If MsgBox("Deseja Encerrar o Sistema? ", MsgBoxStyle.YesNo + MsgBoxStyle.Information) <> MsgBoxResult.Yes Then
                    Exit Sub
                End If

                EncerrarTela()
                End
            End If
        End If

        If e.KeyCode = Keys.F11 Then ' transferir/retornar  movto para o banco da nuvem - direto
            ' The transfer window opens only when TipoBcoDados is "SQL"; with any other database
            ' type only a message is shown.
            If TipoBcoDados = "SQL" Then
                TransferirMovimentoOff.Show()
            Else
                MsgBox("Atenção! Somente utilizar esta opção conectado ao banco na nuvem(SQL)", MsgBoxStyle.Information)
            End If
        End If

        If e.KeyCode = Keys.F12 Then
            FrmSenhaINI.ShowDialog()
        End If

    End Sub

End Class

End Namespace
