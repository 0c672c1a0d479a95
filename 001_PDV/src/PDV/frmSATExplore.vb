' Shows the PedidosSAT records for a date range in a grid and lets the operator search, reprocess,
' cancel or reprint the selected one. Each database query goes through CarregaDataGridView, which
' fills the shared dt table, styles the grid by column position and recomputes the total. The
' search box then filters that same dt in memory through a DataView, without going back to the
' database. The Flag column drives the actions, using the values the Situacao choices map to ('0'
' Aprovados, '1' Rejeitados, '2' Cancelados). Reprocess and cancel pass the row's Pedido, and
' Chave where needed, to the generator classes, then re-run the date query so the grid shows the
' new state.
Imports System.Data
Imports System.Data.OleDb
Imports Pdv.ModuloSAT

Namespace Pdv
Public Class frmSATExplore
    ''' <summary>
    ''' Result of the last database query; the search box filters it, and every handler reads its
    ''' columns by position.
    ''' </summary>
    Dim dt As DataTable
    Dim da As OleDbDataAdapter
    Dim dv As DataView
    Dim DataIni, DataFim, Situacao As String
    ''' <summary>
    ''' One generator and one canceller instance are created with the form and reused for every row
    ''' the operator processes.
    ''' </summary>
    Dim GeraVenda As New classGeraVendaSAT
    Dim retorno() As String
    Dim GeraCancel As New classGeraCancelamentoSAT
    Private Sub frmSATExplore_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        With cboxFiltro
            .Items.Clear()
            With .Items
                .Add("Pedidos")
                .Add("Chave")
            End With
        End With
        With cboxSituacao
            .Items.Clear()
            With .Items
                .Add("Aprovados")
                .Add("Cancelados")
                .Add("Rejeitados")
                .Add("Todos")
            End With
            .SelectedIndex = 3
        End With
        QueryDataGridView()
        ' The SAT password is read from the ini file after the first grid load, so it is available
        ' before any reprocess, cancel or reprint button is used.
        ModuloSAT.SenhaSAT = Fu_le_Meuini("SAT", "SenhaSAT", 20)
    End Sub
    Sub QueryDataGridView()
        ' Access date literals between # are read month first, so the pickers' dates are
        ' reformatted as MM/dd/yyyy whatever the display locale.
        DataIni = Format(CDate(dateInicial.Text), "MM/dd/yyyy")
        DataFim = Format(CDate(dateFinal.Text), "MM/dd/yyyy")
        ' The column order here is a contract: cells 0, 3, 5 and 7 are read elsewhere as Pedido,
        ' Flag, Chave and Valor, and the styling block sizes columns 0 to 7 in this order.
        Sql = "Select Pedido, format(Data,'dd/MM/yyyy') as Data, format(Hora,'hh:MM:ss') as Hora, Flag, Motivo, Chave, nCFe, format(Valor,'##,##0.00') as Valor "
        Sql = Sql + "from PedidosSAT "
        ' No Situacao clause is added, so this query returns every flag even when cboxSituacao
        ' shows another choice.
        Sql = Sql + "where Data >=#" & DataIni & "# and data <= #" & DataFim & "# order by data desc, Hora desc, pedido desc"
        CarregaDataGridView(Sql)
    End Sub
    Sub CarregaDataGridView(ByVal SQL As String)
        Try
            ' A new connection is stored in the shared ConexaoSAT on each call, and the Finally
            ' block closes it whether or not Fill succeeded.
            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
            If ConexaoSAT.State = ConnectionState.Closed Then
                ConexaoSAT.Open()
            End If
            da = New OleDbDataAdapter(SQL, ConexaoSAT)
            dt = New DataTable
            da.Fill(dt)
            dgvPedidosSAT.DataSource = dt
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If ConexaoSAT IsNot Nothing Then ConexaoSAT.Close()
        End Try
        ' Styling runs after the Try block and addresses columns by index, so it depends on the
        ' query returning the eight columns in the order above.
        With dgvPedidosSAT
            .GridColor = Color.Red
            .CellBorderStyle = DataGridViewCellBorderStyle.None
            .BackgroundColor = Color.LightGray
            .DefaultCellStyle.SelectionBackColor = Color.Green
            .DefaultCellStyle.SelectionForeColor = Color.Yellow
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .AllowUserToResizeColumns = False
            .RowsDefaultCellStyle.BackColor = Color.Bisque
            .AlternatingRowsDefaultCellStyle.BackColor = Color.Beige
            .RowsDefaultCellStyle.ForeColor = Color.Black
            .Columns(0).HeaderCell.Style.Font = New Font("Tahoma", 11, FontStyle.Bold)
            .Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(0).Width = 90
            .Columns(1).HeaderCell.Style.Font = New Font("Tahoma", 11, FontStyle.Bold)
            .Columns(1).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(1).Width = 70
            .Columns(2).HeaderCell.Style.Font = New Font("Tahoma", 11, FontStyle.Bold)
            .Columns(2).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(2).Width = 60
            .Columns(3).HeaderCell.Style.Font = New Font("Tahoma", 11, FontStyle.Bold)
            .Columns(3).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(3).Width = 50
            .Columns(4).HeaderCell.Style.Font = New Font("Tahoma", 11, FontStyle.Bold)
            .Columns(4).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(4).Width = 230
            .Columns(5).HeaderCell.Style.Font = New Font("Tahoma", 11, FontStyle.Bold)
            .Columns(5).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(5).Width = 290
            .Columns(6).HeaderCell.Style.Font = New Font("Tahoma", 11, FontStyle.Bold)
            .Columns(6).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(6).Width = 80
            .Columns(7).HeaderCell.Style.Font = New Font("Tahoma", 11, FontStyle.Bold)
            .Columns(7).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(7).Width = 80
        End With
        totalizaCupons()
    End Sub

    Private Sub totalizaCupons()
        Dim ValorTotal As Decimal = 0
        For Each row As DataGridViewRow In dgvPedidosSAT.Rows
            ' Valor arrives as text already formatted by the query; null or empty cells are
            ' skipped, and the rest are converted implicitly to Decimal when added.
            If Not IsDBNull(row.Cells(7).Value) AndAlso row.Cells(7).Value <> vbNullString Then
                ValorTotal += row.Cells(7).Value
            End If
        Next
        txtValorCuponsSAT.Text = "R$ " + Format(ValorTotal, "##,##0.00")
    End Sub
    Private Sub txtProcura_TextChanged(sender As Object, e As EventArgs) Handles txtProcura.TextChanged
        ' With no loaded rows there is nothing to filter, so typing does nothing.
        If dt.Rows.Count = 0 Then
        Else
            Try
                Select Case cboxSituacao.Text
                    Case "Aprovados"
                        Situacao = " and flag ='0'"
                    Case "Cancelados"
                        Situacao = " and flag ='2'"
                    Case "Rejeitados"
                        Situacao = " and flag ='1'"
                    Case "Todos"
                        Situacao = ""
                End Select
                ' SelectedItem is Nothing until the operator picks a field; then neither case runs
                ' and dv keeps whatever it held before.
                Select Case cboxFiltro.SelectedItem
                    Case "Pedidos"
                        ' Pedido is converted to a string so that LIKE can match part of the
                        ' number; for example, typing 12 keeps orders 12, 112 and 1203.
                        dv = New DataView(dt, "CONVERT(Pedido, 'System.String') like '%" + txtProcura.Text + "%'" + Situacao, "data asc, pedido desc", DataViewRowState.OriginalRows)
                    Case "Chave"
                        dv = New DataView(dt, "chave like '%" + txtProcura.Text + "%'" + Situacao, "data asc, pedido desc", DataViewRowState.OriginalRows)
                End Select
                ' Rebinding to the view does not call totalizaCupons, so the total still reflects
                ' the last database query, not the filtered rows.
                dgvPedidosSAT.DataSource = dv
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    Private Sub cmdConfirma_Click(sender As Object, e As EventArgs) Handles cmdConfirma.Click
        DataIni = Format(CDate(dateInicial.Text), "MM/dd/yyyy")
        DataFim = Format(CDate(dateFinal.Text), "MM/dd/yyyy")
        ' Unlike QueryDataGridView, this query appends the Situacao clause; choosing Cancelados,
        ' for example, adds " and flag ='2'" before the order by.
        Select Case cboxSituacao.Text
            Case "Aprovados"
                Situacao = " and flag ='0'"
            Case "Cancelados"
                Situacao = " and flag ='2'"
            Case "Rejeitados"
                Situacao = " and flag ='1'"
            Case "Todos"
                Situacao = ""
        End Select
        Sql = "Select Pedido, format(Data,'dd/MM/yyyy') as Data,format(Hora,'hh:MM:ss') as Hora, Flag, Motivo, Chave, nCFe, format(Valor,'##,##0.00') as Valor "
        Sql = Sql + " from PedidosSAT where Data >=#" & DataIni & "# "
        Sql = Sql + "and data <= #" & DataFim & "# " & Situacao & " order by Data desc  , Hora Desc , pedido desc"
        CarregaDataGridView(Sql)
    End Sub

    Private Sub cmdSair_Click(sender As Object, e As EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub
    Private Sub cmdReprocessarCupom_Click(sender As Object, e As EventArgs) Handles cmdReprocessarCupom.Click
        If dgvPedidosSAT.RowCount = 0 Then
            Exit Sub
        Else
            log(Now() & " **** Inicia o Processo do Cupom SAT ****", App_Path() & "LOGPDV.dat")
            ' A row without a Chave skips the check and goes straight to regeneration.
            If IsDBNull(dgvPedidosSAT.CurrentRow.Cells(5).Value) = False Then
                ' Only "N" stops the process; "S" and an empty answer both continue to
                ' GerandoVendaSAT.
                If VerificaCFe(dgvPedidosSAT.CurrentRow.Cells(0).Value, dgvPedidosSAT.CurrentRow.Cells(3).Value, dgvPedidosSAT.CurrentRow.Cells(5).Value) = "N" Then
                    log(Now() & " **** Finaliza o Processo do Cupom SAT ****", App_Path() & "LOGPDV.dat")
                    Exit Sub
                End If
            End If
            GeraVenda.GerandoVendaSAT(dgvPedidosSAT.CurrentRow.Cells(0).Value)
            ' The refresh uses the unfiltered date query, so the grid afterwards shows all flags
            ' for the chosen dates.
            QueryDataGridView()

        End If
    End Sub

    ''' <summary>
    ''' Returns "S" to allow reprocessing, "N" to refuse, or an empty string for a flag outside 0, 1
    ''' and 2. Flag is overridden with "2" when the database already holds a cancelled row for this
    ''' order and coupon number.
    ''' </summary>
    Public Function VerificaCFe(NumPedido As String, Flag As String, chave As String) As String
        Dim LimparCupom As String = String.Empty
        Dim CUP_ECF As Integer = 0
        Try
            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
            If ConexaoSAT.State = ConnectionState.Closed Then
                ConexaoSAT.Open()
            End If
            ' OleDb binds ? placeholders by position, not by name, so parameters must be added in
            ' the same order as the placeholders.
            Sql = "SELECT nCFE FROM PedidosSAT where chave = ?"
            cmd = New OleDbCommand(Sql, ConexaoSAT)
            cmd.Parameters.AddWithValue("chave", If(chave, ""))
            MyDR = cmd.ExecuteReader
            If MyDR.Read Then
                ' When no row matches the key, CUP_ECF stays 0, and the next query looks for nCFE
                ' = 0.
                CUP_ECF = MyDR!nCFE
            End If
            MyDR.Close()
        Catch ex As Exception
            MsgBox(ex.Message + "")
            If ConexaoSAT IsNot Nothing AndAlso ConexaoSAT.State = ConnectionState.Open Then
                ConexaoSAT.Close()
            End If
            ' Any failure in the first lookup is treated as a refusal.
            Return "N"
        End Try
        Sql = "SELECT flag FROM PedidosSAT WHERE flag = '2' and Pedido = ? and nCFE = ?"
        ' This reuses the connection opened inside the Try above; it is closed only after the
        ' second reader.
        cmd = New OleDbCommand(Sql, ConexaoSAT)
        cmd.Parameters.AddWithValue("Pedido", If(NumPedido, ""))
        cmd.Parameters.AddWithValue("nCFE", CUP_ECF)
        MyDR = cmd.ExecuteReader
        Try
            If MyDR.Read Then
                Flag = "2"
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        MyDR.Close()
        If ConexaoSAT.State = ConnectionState.Open Then
            ConexaoSAT.Close()
        End If

        ' Flag "1" reprocesses without asking. Flag "0" needs the operator's confirmation, which
        ' is written to the log either way.
        Select Case Flag
            Case "0"
                If MsgBox("Pedido Já Autorizado, Deseja Reprocessar?", vbYesNo + vbInformation, "ATENÇÃO") = MsgBoxResult.Yes Then
                    LimparCupom = "S"
                    log(Now() & " Pedido: " & NumPedido & " já Autorizado, Deseja Repocessar? *SIM* ", App_Path() & "LOGPDV.dat")
                Else
                    LimparCupom = "N"
                    log(Now() & " Pedido: " & NumPedido & " já Autorizado, Deseja Repocessar? *NÃO* ", App_Path() & "LOGPDV.dat")
                End If
            Case "2"
                MsgBox("CFe Já Cancelado. Não é Possível Reprocessa-lo!", vbCritical, "ATENÇÃO")
                LimparCupom = "N"
            Case "1"
                LimparCupom = "S"
        End Select
        Return LimparCupom
    End Function

    Private Sub cmdCancelarCupom_Click(sender As Object, e As EventArgs) Handles cmdCancelarCupom.Click
        If dgvPedidosSAT.CurrentRow Is Nothing Then Exit Sub
        ' The row's Pedido and Chave are passed as they are, with no flag check; the grid is
        ' reloaded afterwards to show the result.
        GeraCancel.GeraCancelamentoSAT(dgvPedidosSAT.CurrentRow.Cells(0).Value, dgvPedidosSAT.CurrentRow.Cells(5).Value)
        QueryDataGridView()
    End Sub

    Private Sub cmdReimprimirCFe_Click(sender As Object, e As EventArgs) Handles cmdReimprimirCFe.Click
        Dim Pedido, Flag As String
        If dgvPedidosSAT.CurrentRow Is Nothing Then Exit Sub
        Pedido = dgvPedidosSAT.CurrentRow.Cells(0).Value
        Flag = dgvPedidosSAT.CurrentRow.Cells(3).Value
        ' Only approved coupons are reprinted; any other flag value does nothing.
        Select Case Flag
            Case "0"
                ' The print code runs while Reimpressao is "S". The flag returns to "N" even if
                ' ParametrosImpressao throws.
                ModuloSAT.Reimpressao = "S"
                Try
                    Dim ImprimirCFe As New classImpressaoVendaSAT
                    ImprimirCFe.ParametrosImpressao(Pedido, PIPES)
                Finally
                    ModuloSAT.Reimpressao = "N"
                End Try
            Case "1"
                MsgBox("Não é Possível Reimprimir Um CFe Rejeitado", vbCritical, "ATENÇÃO")
            Case "2"
                MsgBox("Não é Possível Reimprimir Um CFe Cancelado", vbCritical, "ATENÇÃO")
        End Select
    End Sub

    Private Sub cmdConfigSAT_Click(sender As Object, e As EventArgs) Handles cmdConfigSAT.Click
        FrmSenha_ConfigSAT.ShowDialog()
    End Sub

    Private Sub cmdRelatoriosSAT_Click(sender As Object, e As EventArgs) Handles cmdRelatoriosSAT.Click
        frmRelatorioSAT.ShowDialog()
    End Sub

End Class
End Namespace
