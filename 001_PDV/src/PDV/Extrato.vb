' Shows one customer's statement, picked by codcli: purchases from vendas for the chosen date
' range in DataGridView1, and credits from creditos up to the end date in DataGridView2. On load,
' ConferirSaldo first sums every credit and every sale for the customer, with no date limit, into
' ws_Creditos, ws_vendas and the shared Saldo. Then CarregaDataGridviewPedido fills both grids.
' The grid queries run through the shared ConexaoCantina, which ConferirSaldo replaces, and the
' shared Sql, da and ds variables. Changing either date picker reloads both grids but leaves the
' balance labels as they were.
Imports System.Data
Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Xml.XPath
Namespace Pdv
Public Class Extrato
    Dim oCreditos As New BLL.Creditos
    Dim creditos As New Model.Creditos
    
    ''' <summary>
    ''' All-time sums written by ConferirSaldo and read again by the load check; a failed query
    ''' leaves the previous value, zero on first use.
    ''' </summary>
    Dim ws_Creditos As Decimal
    Dim ws_vendas As Decimal

    Private Sub Extrato_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Setting the picker raises DataInicial_ValueChanged when the value actually changes, so
        ' the grids can load here already, before ConferirSaldo has run.
        DataInicial.Value = "01/06/2024"

        ' Must run before the grids load: it leaves an open connection from ConnectionStringSaldo
        ' in ConexaoCantina, and the adapters below query through that variable.
        Call ConferirSaldo()
        Call CarregaDataGridviewPedido()

        ' Both queries sort ascending, so selecting and scrolling to the last row brings the
        ' newest entry into view.
        If DataGridView1.Rows.Count > 0 Then
            DataGridView1.CurrentCell = DataGridView1.Rows(DataGridView1.Rows.Count - 1).Cells(0)
            DataGridView1.FirstDisplayedScrollingRowIndex = DataGridView1.Rows.Count - 1

        End If

        If DataGridView2.Rows.Count > 0 Then
            DataGridView2.CurrentCell = DataGridView2.Rows(DataGridView2.Rows.Count - 1).Cells(0)
            DataGridView2.FirstDisplayedScrollingRowIndex = DataGridView2.Rows.Count - 1

        End If


        ' Compares the shared Saldo with the sums kept in this form's fields and only warns;
        ' nothing is corrected.
        If Saldo <> ws_Creditos - ws_vendas Then
            MsgBox("Atenção! verificar saldo.", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Reloads credits first, then purchases, so a single call refreshes both grids and both period
    ''' labels.
    ''' </summary>
    Private Sub CarregaDataGridviewPedido()

        Call CarregaDataGridViewCreditos()
        DataGridView1.DataSource = Nothing


        ' Style 103 turns data into dd/mm/yyyy text, so that column sorts as text. Total is
        ' qtde*valor, rounded to two decimals by the server.
        Sql = " select a_rgm,pedido,produto,descrição,qtde,convert(decimal(15,2),valor)  As valor ,convert(decimal(15,2),qtde*valor)  As Total ,convert(varchar,data,103) as data "
        ' OleDb binds ? parameters by position, not by name, so the AddWithValue calls below must
        ' stay in this order. Both date bounds take in their whole day.
        Sql = Sql & " from vendas where data >= ? and data < ? and a_rgm = ? order by contador asc "
        da = New OleDb.OleDbDataAdapter(Sql, conexaoCantina)
        da.SelectCommand.Parameters.AddWithValue("?", DataInicial.Value)
        ' Example: an end value of day 10 at 14:30 becomes day 11 at 00:00, so every sale on day
        ' 10 passes the < test.
        da.SelectCommand.Parameters.AddWithValue("?", DataFinal.Value.Date.AddDays(1))
        da.SelectCommand.Parameters.AddWithValue("?", codcli)
        ' A new DataSet each call keeps the previous table from being reused or appended to.
        ds = New DataSet()
        da.Fill(ds, "vendas")
        DataGridView1.DataSource = ds.Tables("vendas")


        Dim linha As DataGridViewRow
        linha = DataGridView1.RowTemplate
        linha.Height = 20
        linha.MinimumHeight = 20


        '===========================================================
        'propriedade do gridview para celular

        DataGridView1.GridColor = Color.Red
        DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.None
        DataGridView1.BackgroundColor = Color.LightGray
        DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Green
        DataGridView1.DefaultCellStyle.SelectionForeColor = Color.Yellow
        DataGridView1.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        DataGridView1.AllowUserToResizeColumns = False

        'deixa a dgv zebrada
        DataGridView1.RowsDefaultCellStyle.BackColor = Color.Bisque
        DataGridView1.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        'formata as colunas do gridview
        DataGridView1.Columns("a_rgm").Visible = False
        DataGridView1.Columns("pedido").Width = 50
        DataGridView1.Columns("produto").Width = 50
        DataGridView1.Columns("descrição").Width = 200
        DataGridView1.Columns("data").Width = 70

        DataGridView1.Columns("qtde").Width = 50
        DataGridView1.Columns("valor").Width = 50
        DataGridView1.Columns("total").Width = 50

        'Alinha as colunas do datagridview
        DataGridView1.Columns("qtde").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns("valor").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns("total").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        'soma valor
        Dim total As Decimal = 0
        ' Only positive totals are added, so zero or negative lines are left out. Example: totals
        ' 5.00, -2.00 and 3.50 give 8.50.
        For Each dr As DataGridViewRow In DataGridView1.Rows
            If DataGridView1.Rows(dr.Index).Cells("total").Value > 0 Then
                total += DataGridView1.Rows(dr.Index).Cells("total").Value
            End If
        Next

        ' Decimal is joined to the text with default formatting, so the number of decimals follows
        ' the value and is not fixed at two.
        Label3.Text = "Total do período R$ " & total


    End Sub


    ''' <summary>
    ''' Fills the credits grid and LblCreditos. Because of the fixed start date, this total can
    ''' differ from the all-time credit sum shown by ConferirSaldo.
    ''' </summary>
    Private Sub CarregaDataGridViewCreditos()

        '*****************************************************************************************************************************************************************
        'CARREGA DADOS DE VENDAS E CREDITOS
        DataGridView2.DataSource = Nothing

        ' Data and DataMov both come back as dd/mm/yyyy text. The grid finds the Data column by
        ' its alias below.
        Sql = " select a_rgm,convert(varchar,data,103) as Data  ,convert(decimal(15,2),credito)  As Credito,convert(varchar,datamov,103) as DataMov "
        ' Credits start from a fixed date, not from DataInicial, so this list ignores the start
        ' picker. The parameters are bound in order: the day after DataFinal, then codcli.
        Sql = Sql & "   from creditos where data >='01/01/2024' and data < ? and a_rgm = ? order by lançamento  "

        da = New OleDb.OleDbDataAdapter(Sql, conexaoCantina)
        da.SelectCommand.Parameters.AddWithValue("?", DataFinal.Value.Date.AddDays(1))
        da.SelectCommand.Parameters.AddWithValue("?", codcli)
        ds = New DataSet()
        da.Fill(ds, "creditos")
        DataGridView2.DataSource = ds.Tables("creditos")


        Dim linha As DataGridViewRow
        linha = DataGridView2.RowTemplate
        linha.Height = 20
        linha.MinimumHeight = 20


        '===========================================================
        'propriedade do gridview para celular

        DataGridView2.GridColor = Color.Red
        DataGridView2.CellBorderStyle = DataGridViewCellBorderStyle.None
        DataGridView2.BackgroundColor = Color.LightGray
        DataGridView2.DefaultCellStyle.SelectionBackColor = Color.Green
        DataGridView2.DefaultCellStyle.SelectionForeColor = Color.Yellow
        DataGridView2.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        DataGridView2.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        DataGridView2.AllowUserToResizeColumns = False

        'deixa a dgv zebrada
        DataGridView2.RowsDefaultCellStyle.BackColor = Color.Bisque
        DataGridView2.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige

        'formata as colunas do gridview
        DataGridView2.Columns("a_rgm").Visible = False
        DataGridView2.Columns("data").Width = 70

        DataGridView2.Columns("credito").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        'soma valor
        Dim total As Decimal = 0
        ' As with purchases, only credits above zero count toward the label.
        For Each dr As DataGridViewRow In DataGridView2.Rows
            If DataGridView2.Rows(dr.Index).Cells("credito").Value > 0 Then
                total += DataGridView2.Rows(dr.Index).Cells("credito").Value
            End If
        Next

        LblCreditos.Text = "Créditos R$ " & total


    End Sub


    ''' <summary>
    ''' Each date change runs both grid loads again. The balance from ConferirSaldo is not
    ''' recomputed.
    ''' </summary>
    Private Sub DataInicial_ValueChanged(sender As Object, e As EventArgs) Handles DataInicial.ValueChanged
        Call CarregaDataGridviewPedido()
    End Sub

    Private Sub DataFinal_ValueChanged(sender As Object, e As EventArgs) Handles DataFinal.ValueChanged
        Call CarregaDataGridviewPedido()
    End Sub

    ''' <summary>
    ''' Runs two separate aggregate queries for codcli over all dates, each on a new connection, and
    ''' builds the balance labels and Saldo from the results.
    ''' </summary>
    Private Sub ConferirSaldo()



        '***********************************************************************************************************************
        'VERIFICAR O SALDO CREDITOS menos vendas
        Try

            Sql = " Select sum(credito) as creditos from creditos where a_rgm = ?  "

            ConexaoCantina = New OleDb.OleDbConnection(ConnectionStringSaldo)
            If ConexaoCantina.State = ConnectionState.Closed Then
                ConexaoCantina.Open()
            End If

            cmd = New OleDb.OleDbCommand(Sql, conexaoCantina)
            cmd.Parameters.AddWithValue("?", codcli)
            MyDR = cmd.ExecuteReader

            If MyDR.Read Then
                ' sum over no rows returns NULL, so a customer with no credits gets 0 instead of a
                ' cast error.
                If IsDBNull(MyDR("creditos")) Then
                    ws_Creditos = 0
                Else
                    ws_Creditos = MyDR("creditos")
                End If
            End If
            MyDR.Close()

        Catch ex As Exception
            MsgBox("Erro verificando credito on line. " & ex.Message)
        End Try
        '**************************************************************************************************************

        Try

            Sql = " Select   sum(Valor * qtde) as vendas from vendas where a_rgm = ?"
            ' Closes the connection opened for the credit query before a new one takes its place.
            ' The new connection is left open for the grid loads.
            If ConexaoCantina IsNot Nothing Then ConexaoCantina.Close()
            ConexaoCantina = New OleDb.OleDbConnection(ConnectionStringSaldo)
            If ConexaoCantina.State = ConnectionState.Closed Then
                ConexaoCantina.Open()
            End If

            cmd = New OleDb.OleDbCommand(Sql, conexaoCantina)
            cmd.Parameters.AddWithValue("?", codcli)
            MyDR = cmd.ExecuteReader

            If MyDR.Read Then
                If IsDBNull(MyDR("vendas")) Then
                    ws_vendas = 0
                Else
                    ws_vendas = MyDR("vendas")
                End If
            End If
            MyDR.Close()

        Catch ex As Exception
            MsgBox("Erro verificando vendas. " & ex.Message)
        End Try

        'verifica se existe saldo em aberto

        If FormatNumber(ws_Creditos - ws_vendas, 2) > 0 Then
            lblcreditototal.ForeColor = Color.Blue
            lblcreditototal.Text = " Créditos: " & FormatNumber(ws_Creditos, 2) & "  (-) Vendas: " & FormatNumber(ws_vendas, 2) & " (=) Saldo: " & FormatNumber(ws_Creditos - ws_vendas, 2)
        Else
            lblcreditototal.ForeColor = Color.Red
            lblcreditototal.Text = " Créditos: " & FormatNumber(ws_Creditos, 2) & "  (-) Vendas: " & FormatNumber(ws_vendas, 2) & " (=) Saldo: " & FormatNumber(ws_Creditos - ws_vendas, 2)

        End If

        ' Stored unrounded in the shared Saldo, which Extrato_Load then compares with the same
        ' difference.
        Saldo = ws_Creditos - ws_vendas

        lblSaldo.Text = "Saldo R$ " & FormatNumber(Saldo, 2)
    End Sub

    Private Sub DataGridView2_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellContentClick

    End Sub
End Class
End Namespace
