' Fills the order search grid from the class-level Sql query over Conexao, then lays out the
' columns and computes totals for whichever view radio button is checked. The devolution, summary
' and orders views split the "valor" column into positive sales and non-positive returns. The
' orders view also keeps "Agrupa Retira" rows in a separate total and counts rows with no key. The
' SAT view checks that receipt numbers taken from each key run in sequence and that each receipt's
' XML file exists, gathering warnings in WS_Opção for one message box at the end. The other
' handlers open an order's items on click, adapt the filter inputs to the chosen criterion, and
' move the current cell on a text search.
Imports System.Data.OleDb
Imports System.Linq
Imports System.IO
Imports System.IO.File
Imports System.Xml

Namespace Pdv
Partial Public Class frmProcurarPedido
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sql and Conexao must already hold the query and connection for the checked view, because the
    ''' grid's columns come straight from that query's result.
    ''' </summary>
    Private Sub CarregaDataGridviewPedido()
        ' Counts rows whose key is null. Only the orders view increments it, so the warning at the
        ' end can fire only after that view.
        Dim CountLinhas As Integer = 0
        ' Expected next SAT receipt number. A value of 0 means it has not yet been taken from the
        ' first row.
        Dim Teste1 As Double = 0

        ' Detaching the old source first lets the grid rebuild its columns from the new table
        ' instead of keeping the previous view's layout.
        DataGridProcuraPed.DataSource = Nothing
        da = New OleDbDataAdapter(Sql, Conexao)
        ds = New DataSet()
        ' da and ds are replaced on every call, so the "Pedido" table holds only this query's
        ' rows.
        da.Fill(ds, "Pedido")
        DataGridProcuraPed.DataSource = ds.Tables("Pedido")

        With DataGridProcuraPed.RowTemplate
            .Height = 20
            .MinimumHeight = 20
        End With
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

        ' Each branch names the columns its query is expected to return. A name that is absent
        ' gives Nothing from Columns(...), and setting its Width then throws. This view only sizes
        ' columns and leaves the labels as they were.
        If RadioPedidosRecebidos.Checked = True Then
            DataGridProcuraPed.Columns("pedido").Width = 70
            DataGridProcuraPed.Columns("Valor_Pedido").Width = 250
            DataGridProcuraPed.Columns("Documento").Width = 50
            DataGridProcuraPed.Columns("Valor_Caixa").Width = 80
            DataGridProcuraPed.Columns("Pedidos").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridProcuraPed.Columns("Data").Width = 80
            DataGridProcuraPed.Columns("Diferença").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridProcuraPed.Columns("Chave").Width = 300
        ElseIf radioDevolução.Checked = True Then
            DataGridProcuraPed.Columns("pedido").Width = 70
            DataGridProcuraPed.Columns("cliente").Width = 250
            DataGridProcuraPed.Columns("código").Width = 50
            DataGridProcuraPed.Columns("VALOR").Width = 80
            DataGridProcuraPed.Columns("VALOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridProcuraPed.Columns("Data").Width = 70
            DataGridProcuraPed.Columns("Pedido Cliente").Width = 80
            DataGridProcuraPed.Columns("Pedido Cliente").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridProcuraPed.Columns("cupom").Width = 60
            DataGridProcuraPed.Columns("Chave").Width = 300

            ' Contador is shown as it stood before this call, since this branch never updates it.
            Label8.Text = Contador & " pedidos Localizados."
            Dim TotalizaDevCred As Decimal = 0
            Dim TotalizaDevDeb As Decimal = 0
            AgrupaRetira = 0
            ' Positive values count as sales, and zero or negative values count as returns, so the
            ' total is the plain sum. For example, 100, -30 and 0 give Vendas 100, Devoluções -30
            ' and Total 70.
            For Each oRow As DataGridViewRow In DataGridProcuraPed.Rows
                If DataGridProcuraPed.Rows(oRow.Index).Cells("valor").Value > 0 Then
                    TotalizaDevCred += DataGridProcuraPed.Rows(oRow.Index).Cells("valor").Value
                Else
                    TotalizaDevDeb += DataGridProcuraPed.Rows(oRow.Index).Cells("valor").Value
                End If
            Next

            Label9.Text = "Vendas R$ " & FormatNumber(TotalizaDevCred, 2)
            Label11.Text = "Devoluções R$ " & FormatNumber(TotalizaDevDeb, 2)
            Label12.Text = "Total Recebido R$ " & FormatNumber(TotalizaDevCred + TotalizaDevDeb, 2)
        ElseIf RadioResumo.Checked Then
            Label8.Text = Contador & " pedidos Localizados."
            Dim TotalizaPedCred As Decimal = 0
            Dim TotalizaPedDeb As Decimal = 0
            AgrupaRetira = 0
            For Each oRow As DataGridViewRow In DataGridProcuraPed.Rows
                If DataGridProcuraPed.Rows(oRow.Index).Cells("valor").Value > 0 Then
                    TotalizaPedCred += DataGridProcuraPed.Rows(oRow.Index).Cells("valor").Value
                Else
                    TotalizaPedDeb += DataGridProcuraPed.Rows(oRow.Index).Cells("valor").Value
                End If
            Next

            Label9.Text = "Vendas R$ " & FormatNumber(TotalizaPedCred, 2)
            Label11.Text = "Devoluções R$ " & FormatNumber(TotalizaPedDeb, 2)
            Label12.Text = "Total Recebido R$ " & FormatNumber(TotalizaPedCred + TotalizaPedDeb, 2)
        ElseIf radioPedidos.Checked Then
            DataGridProcuraPed.Columns("pedido").Width = 70
            DataGridProcuraPed.Columns("cliente").Width = 250
            DataGridProcuraPed.Columns("código").Width = 50
            DataGridProcuraPed.Columns("VALOR").Width = 80
            DataGridProcuraPed.Columns("VALOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridProcuraPed.Columns("Data").Width = 70
            DataGridProcuraPed.Columns("Pedido Cliente").Width = 80
            DataGridProcuraPed.Columns("Pedido Cliente").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridProcuraPed.Columns("cupom").Width = 60
            DataGridProcuraPed.Columns("comanda").Width = 60
            DataGridProcuraPed.Columns("Chave").Width = 300
            DataGridProcuraPed.Columns("Nota").Width = 60
            DataGridProcuraPed.Columns("Emissão").Width = 80
            DataGridProcuraPed.Columns("Motivo").Width = 300

            Label8.Text = Contador & " pedidos Localizados."
            Dim TotalizaPedCred As Decimal = 0
            Dim TotalizaPedDeb As Decimal = 0
            AgrupaRetira = 0
            For Each oRow As DataGridViewRow In DataGridProcuraPed.Rows

                ' A null key marks an order with no SAT receipt; these rows feed the optional
                ' warning below.
                If IsDBNull((DataGridProcuraPed.Rows(oRow.Index).Cells("chave").Value)) Then
                    CountLinhas = CountLinhas + 1
                End If
                ' Obs is checked before the sign, so an "Agrupa Retira" row never reaches sales or
                ' returns, whatever its value. FormatNumber rounds the value to two decimals as
                ' text, which is converted back when it is added.
                If DataGridProcuraPed.Rows(oRow.Index).Cells("Obs").Value.ToString.Contains("Agrupa Retira") Then
                    AgrupaRetira = AgrupaRetira + FormatNumber(DataGridProcuraPed.Rows(oRow.Index).Cells("valor").Value, 2)
                ElseIf DataGridProcuraPed.Rows(oRow.Index).Cells("valor").Value > 0 Then
                    ' For the "SQL" setting, the value's text has its dots turned into commas
                    ' before CDbl parses it with the current culture. For example, "12.50" becomes
                    ' "12,50", which reads as 12.5 where the comma is the decimal mark.
                    If TipoBcoDados = "SQL" Then
                        TotalizaPedCred = TotalizaPedCred + CDbl(DataGridProcuraPed.Rows(oRow.Index).Cells("valor").Value.ToString.Replace(".", ","))
                    Else
                        TotalizaPedCred += DataGridProcuraPed.Rows(oRow.Index).Cells("valor").Value
                    End If

                Else
                    If TipoBcoDados = "SQL" Then
                        TotalizaPedDeb = TotalizaPedDeb + CDbl(DataGridProcuraPed.Rows(oRow.Index).Cells("valor").Value.ToString.Replace(".", ","))
                    Else
                        TotalizaPedDeb += DataGridProcuraPed.Rows(oRow.Index).Cells("valor").Value
                    End If

                End If
            Next

            Label9.Text = "Vendas R$ " & FormatNumber(TotalizaPedCred, 2)

            LblRetira.Text = "Retiras R$ " & FormatNumber(AgrupaRetira, 2)

            Label11.Text = "Devoluções R$ " & FormatNumber(TotalizaPedDeb, 2)
            ' Unlike the other views, this total also includes the retiras. Sales 200, returns -50
            ' and retiras 30 give 180.
            Label12.Text = "Total Recebido R$ " & FormatNumber(TotalizaPedCred + TotalizaPedDeb + AgrupaRetira, 2)

        ElseIf RadioSAT.Checked Then

            DataGridProcuraPed.Columns("pedido").Width = 70
            DataGridProcuraPed.Columns("cliente").Width = 250
            DataGridProcuraPed.Columns("código").Width = 50
            DataGridProcuraPed.Columns("VALOR").Width = 80
            DataGridProcuraPed.Columns("VALOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridProcuraPed.Columns("Data").Width = 70
            DataGridProcuraPed.Columns("Pedido Cliente").Width = 80
            DataGridProcuraPed.Columns("Pedido Cliente").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridProcuraPed.Columns("cupom").Width = 60
            DataGridProcuraPed.Columns("Chave").Width = 300
            Label8.Text = Contador & " pedidos Localizados."
            Dim TotalizaCupomEmitido As Decimal = 0
            Dim TotalizaCupomCancelado As Decimal = 0
            AgrupaRetira = 0
            ' Contador is reset after Label8 has already shown its old value, so the new count
            ' appears only in Label9.
            Contador = 0
            ' WS_Opção is cleared only here. In the other views it keeps its earlier contents,
            ' which are shown again below if they are not empty.
            WS_Opção = ""
            For Each oRow As DataGridViewRow In DataGridProcuraPed.Rows
                If DataGridProcuraPed.Rows(oRow.Index).Cells("obs").Value.ToString <> "Cancelado" Then
                    TotalizaCupomEmitido += DataGridProcuraPed.Rows(oRow.Index).Cells("valor").Value
                    ' The folder is the four-digit year and two-digit month of the row's date; for
                    ' cancelled receipts, of today. Issued receipts use the AD prefix and cancelled
                    ' ones use ADC, both under PathCFe.
                    NomeArquivoSat = PathCFe & "\Vendas\" & (Format(Year(DataGridProcuraPed.Rows(oRow.Index).Cells("Data").Value), "0000") & Format(Month(DataGridProcuraPed.Rows(oRow.Index).Cells("Data").Value), "00")) & "\AD" & DataGridProcuraPed.Rows(oRow.Index).Cells("chave").Value & ".xml"
                Else
                    ' Cancelled receipts are added to both totals, so the final figure is issued
                    ' minus cancelled. For example, rows of 100 and a cancelled 40 give Emitidos
                    ' 140, Cancelados 40 and Total 100.
                    TotalizaCupomEmitido += DataGridProcuraPed.Rows(oRow.Index).Cells("valor").Value
                    TotalizaCupomCancelado += DataGridProcuraPed.Rows(oRow.Index).Cells("valor").Value
                    NomeArquivoSat = PathCFe & "\Cancelamentos\" & (Format(Year(Today), "0000") & Format(Month(Today), "00")) & "\ADC" & DataGridProcuraPed.Rows(oRow.Index).Cells("chave").Value & ".xml"
                End If
                Contador = Contador + 1
                ' Mid takes six characters from position 32 of the key (1-based), and they are
                ' converted to the Double.
                If Teste1 = 0 Then
                    Teste1 = Mid(DataGridProcuraPed.Rows(oRow.Index).Cells("chave").Value, 32, 6)
                End If
                ' A mismatch reports the expected number as missing, then resyncs to the actual
                ' one. For numbers 101, 102 and 104, the row after 102 expects 103, so 103 is
                ' reported and counting resumes from 104. For 101 then 105, only 102 is reported.
                ' The check relies on the grid rows being ordered by receipt number.
                If Teste1 <> Mid(DataGridProcuraPed.Rows(oRow.Index).Cells("chave").Value, 32, 6) Then
                    WS_Opção = WS_Opção + "Cupom  SAT não consta no sistema: " & Teste1 & vbNewLine
                    Teste1 = Mid(DataGridProcuraPed.Rows(oRow.Index).Cells("chave").Value, 32, 6)
                End If
                Teste1 = Teste1 + 1
                ' Tests the path built for this row in the issued or cancelled branch above.
                If System.IO.File.Exists(NomeArquivoSat) = False Then
                    WS_Opção = WS_Opção + "Arquivo Xml não encontrado: " & DataGridProcuraPed.Rows(oRow.Index).Cells("chave").Value & vbNewLine
                End If
            Next

            Label9.Text = "Cupons Emitidos (" & Contador & ") R$ " & FormatNumber(TotalizaCupomEmitido, 2)
            Label11.Text = "Cancelados R$ " & FormatNumber(TotalizaCupomCancelado, 2)
            Label12.Text = "Total Emitidos R$ " & FormatNumber(TotalizaCupomEmitido - TotalizaCupomCancelado, 2)
        End If

        ' The warning appears only when the PDV setting, trimmed and uppercased, equals "S" and at
        ' least one keyless row was counted.
        If Fu_le_Meuini("PDV", "AvisarPedidoSemSAT", 3).Trim.ToUpper = "S" Then
            If CountLinhas > 0 Then
                MsgBox("Existem " & CountLinhas & " pedidos sem emissão de SAT Fiscal, verificar.", vbInformation)
            End If
        End If


        ' All SAT warnings for the load appear together in a single box.
        If WS_Opção <> "" Then
            MsgBox(WS_Opção)
        End If
    End Sub
    ''' <summary>
    ''' Only the orders, summary and open-comanda views react to a click. They pass the current
    ''' row's first cell, converted to Double, as the order number, and every other view ignores the
    ''' click.
    ''' </summary>
    Private Sub DataGridProcuraPed_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridProcuraPed.CellClick
        If radioPedidos.Checked Then
            ChamaViewItensDoPedido(CDbl(DataGridProcuraPed.CurrentRow.Cells(0).Value))
        ElseIf RadioResumo.Checked Then
            ChamaViewItensDoPedido(CDbl(DataGridProcuraPed.CurrentRow.Cells(0).Value))
        ElseIf RadioComandasAberto.Checked Then
            ChamaViewItensDoPedido(CDbl(DataGridProcuraPed.CurrentRow.Cells(0).Value))
        End If
    End Sub
    ''' <summary>
    ''' The grid is reloaded first, then the filter list is reset to five criteria. Items such as
    ''' "Situação", "Tipo" or "Nota Fiscal" in the handler below are not offered from here.
    ''' </summary>
    Private Sub radioPedidos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radioPedidos.Click
        chamaDataGridViewPedidos()
        cboxFiltroClass.Text = ""
        cboxFiltroClass.Items.Clear()
        cboxFiltroClass.Items.Add("Pedido")
        cboxFiltroClass.Items.Add("Nome Cliente")
        cboxFiltroClass.Items.Add("Código Cliente")
        cboxFiltroClass.Items.Add("Vendedor")
        cboxFiltroClass.Items.Add("Data")
    End Sub
    ''' <summary>
    ''' Every criterion except "Situação" shows the text box and sets the caption. "Situação" shows
    ''' ComboProcura and leaves the caption unchanged. An item not listed here changes nothing.
    ''' </summary>
    Private Sub cboxFiltroClass_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboxFiltroClass.SelectedValueChanged
        If cboxFiltroClass.SelectedItem = "Pedido" Then
            lblFiltro.Text = "Número Pedido:"
            txtFiltroProcura.Visible = True
            ComboProcura.Visible = False
        ElseIf cboxFiltroClass.SelectedItem = "Situação" Then
            txtFiltroProcura.Visible = False
            ComboProcura.Visible = True
        ElseIf cboxFiltroClass.SelectedItem = "Nome Cliente" Then
            lblFiltro.Text = "Nome do Cliente:"
            txtFiltroProcura.Visible = True
            ComboProcura.Visible = False
        ElseIf cboxFiltroClass.SelectedItem = "Código Cliente" Then
            lblFiltro.Text = "Código Cliente:"
            txtFiltroProcura.Visible = True
            ComboProcura.Visible = False
        ElseIf cboxFiltroClass.SelectedItem = "Vendedor" Then
            lblFiltro.Text = "Vendedor:"
            txtFiltroProcura.Visible = True
            ComboProcura.Visible = False
        ElseIf cboxFiltroClass.SelectedItem = "Tipo" Then
            lblFiltro.Text = "Tipo:"
            txtFiltroProcura.Visible = True
            ComboProcura.Visible = False
        ElseIf cboxFiltroClass.SelectedItem = "Pedido do Cliente" Then
            lblFiltro.Text = "Pedido do Cliente:"
            txtFiltroProcura.Visible = True
            ComboProcura.Visible = False
        ElseIf cboxFiltroClass.SelectedItem = "Nota Fiscal" Then
            lblFiltro.Text = "Nota Fiscal:"
            txtFiltroProcura.Visible = True
            ComboProcura.Visible = False
        End If
    End Sub
    Private Sub cmdIr_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Scans column index 1 of each row and makes the first cell whose text contains the typed
    ''' string the current cell, then stops. The match is case-sensitive. Empty text matches the
    ''' first row, and if nothing matches the current cell stays where it was.
    ''' </summary>
    Private Sub txtTESTEE_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTESTEE.TextChanged
        For Each oRow As DataGridViewRow In DataGridProcuraPed.Rows
            For Each Oitem As DataGridViewCell In DataGridProcuraPed.Rows(oRow.Index).Cells
                If Oitem.ColumnIndex = 1 Then
                    If Oitem.Value.ToString.Contains(txtTESTEE.Text) Then
                        DataGridProcuraPed.CurrentCell = Oitem
                        Exit Sub
                    End If
                End If
            Next
        Next
    End Sub
End Class
End Namespace
