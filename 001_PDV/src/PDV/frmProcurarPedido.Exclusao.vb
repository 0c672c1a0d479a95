' Deletes orders and cash-register entries picked in the order search grid, and reloads that grid
' according to the chosen filter. DeletarPedido checks an ini setting and a password, then asks
' for confirmation. It then removes the order's caixa rows, reverses stock, and removes its
' pedidos and recebimento rows; for canteen customers it also adds the order value back to the
' online balance and deletes the online sale. DeletarCaixa removes only caixa and recebimento
' rows, and handles sangria and saldo entries separately. Both read the grid's current row, share
' CaixaModulo's connection, command and reader, reopen the connection whenever it is closed, and
' end by clicking BotãoFiltrar so the grid reloads.
Imports Pdv.Model

Namespace Pdv
    Partial Public Class frmProcurarPedido
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Deletes the order in the current grid row. All work after confirmation runs only when
        ''' VerificarDataDoCaixa returns True for the order number. ws_erro carries failure from
        ''' step to step: a failed caixa delete skips the stock reversal and the order delete, and a
        ''' failed order delete or balance update skips the online steps. The recebimento delete
        ''' runs whatever ws_erro holds.
        ''' </summary>
        Sub DeletarPedido()
            ' The password is asked for only when the ini value is "N", and rows with a negative
            ' valor whose obs contains "Cancelado" skip it. For example, a row with valor -12 and
            ' obs "Cancelado" goes straight to confirmation. Because And does not short-circuit,
            ' both cells are always read.
            If CaixaModulo.Fu_le_Meuini("PDV", "PermitirExcluirPedidos", 3).Trim().ToUpper() = "N" AndAlso
                Not (DataGridProcuraPed.CurrentRow.Cells("valor").Value < 0 And
                DataGridProcuraPed.CurrentRow.Cells("obs").Value.ToString.Contains("Cancelado")) Then
                FrmSenha.ShowDialog()
                ' ValidaSenha is read after the modal dialog returns, and False aborts the whole
                ' deletion.
                If PdvModulo.ValidaSenha = False Then Exit Sub
            End If
            If MsgBox("Confirma exclusão do pedido " & DataGridProcuraPed.CurrentRow.Cells(0).Value & " ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

            ' When the connection is closed, it is replaced rather than just reopened, so it picks
            ' up the current ConnectionString.
            If CaixaModulo.Conexao.State = ConnectionState.Closed Then
                CaixaModulo.Conexao = New OleDb.OleDbConnection(PdvModulo.ConnectionString)
                CaixaModulo.Conexao.Open()
            End If

            Dim NumeroPedido As Double
            Dim PedidoExcluido As Boolean = False
            ' The first cell is taken as the order number through an implicit conversion to
            ' Double.
            NumeroPedido = DataGridProcuraPed.CurrentRow.Cells(0).Value
            If VerificarDataDoCaixa(NumeroPedido) Then
                CaixaModulo.Sql = "select * from caixa where pedidos = ?"
                If CaixaModulo.Conexao.State = ConnectionState.Closed Then CaixaModulo.Conexao.Open()
                CaixaModulo.cmd = New OleDb.OleDbCommand(CaixaModulo.Sql, CaixaModulo.Conexao)
                ' The match text is the order number with a dash added, so order 125 is looked up
                ' as "125-". A matching row means the order was already received, and a second
                ' confirmation is asked for.
                CaixaModulo.cmd.Parameters.AddWithValue("?", DataGridProcuraPed.CurrentRow.Cells(0).Value & "-")
                ' With CloseConnection, closing the reader also closes the shared connection,
                ' which is why each later step checks the state and reopens it.
                CaixaModulo.MyDR = CaixaModulo.cmd.ExecuteReader(CommandBehavior.CloseConnection)
                Try
                    If CaixaModulo.MyDR.Read() Then
                        ' Exit Sub inside the Try still runs the Finally, so the reader is closed
                        ' before the method returns.
                        If MsgBox("Este pedido já foi recebido, confirma sua exclusão ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "ATENÇÃO!") = vbNo Then Exit Sub

                    End If
                Catch ex As Exception
                    MsgBox(Err.Description)
                Finally
                    CaixaModulo.MyDR.Close()
                End Try


                'excluindo pedido
                ws_erro = "0"


                ' Only the first row, the one with the lowest lançamento, supplies the order
                ' value, the customer code and the status used below.
                CaixaModulo.Sql = "select * from pedidos where número = ? order by lançamento"
                If CaixaModulo.Conexao.State = ConnectionState.Closed Then CaixaModulo.Conexao.Open()
                CaixaModulo.cmd = New OleDb.OleDbCommand(CaixaModulo.Sql, CaixaModulo.Conexao)
                CaixaModulo.cmd.Parameters.AddWithValue("?", NumeroPedido)
                CaixaModulo.MyDR = CaixaModulo.cmd.ExecuteReader(CommandBehavior.CloseConnection)

                Try
                    If CaixaModulo.MyDR.Read Then
                        ValorTotalDoPedido = CaixaModulo.MyDR.Item("valor")
                        PdvModulo.ws_codcli = CaixaModulo.MyDR.Item("cliente")
                        ' An order with status "2" is not deleted, and the user is told its
                        ' status.
                        If CaixaModulo.MyDR.Item("status") <> "2" Then

                            'EXCLUINDO CAIXA -Delphi--------------------------------------------------------------------------------

                            Try
                                If ModuloGeral.TipoBcoDados = "SQL" Then

                                    ' On SQL Server, order number 0 deletes only the credit ('C')
                                    ' caixa rows with documento "0". Any other number deletes
                                    ' every caixa row for that documento. Access uses the "Delete
                                    ' *" form instead.
                                    If NumeroPedido = 0 Then
                                        CaixaModulo.MySql = "Delete  from caixa where documento = ? and dc = 'C' "
                                    Else
                                        CaixaModulo.MySql = "Delete  from caixa where documento = ?"
                                    End If
                                Else
                                    CaixaModulo.MySql = "Delete * from caixa where documento = ?"
                                End If

                                CaixaModulo.cmd = New OleDb.OleDbCommand(CaixaModulo.MySql, CaixaModulo.Conexao)
                                ' documento is compared as text, so the number goes through CStr,
                                ' for example 125 becomes "125".
                                CaixaModulo.cmd.Parameters.AddWithValue("?", CStr(NumeroPedido))
                                CaixaModulo.cmd.ExecuteNonQuery()

                                MeuLog.log(String.Format(Now & " - PDV - Caixa excluido: " & NumeroPedido), App_Path() & "LOGPDV.dat")
                            Catch ex As Exception
                                ws_erro = "1"
                                MsgBox("Erro excluindo registro em caixa: " & Err.Description)
                                MeuLog.log(String.Format(Now & " - PDV - Erro ao excluir caixa: " & NumeroPedido & " " & Err.Description), App_Path() & "LOGPDV.dat")


                            End Try
                            If ws_erro = "0" Then
                                ' Stock is reversed only after the caixa rows were removed without
                                ' error, and before the order rows are deleted.
                                Call frmRecebimento.EstornarEstoque(NumeroPedido)
                            End If

                            If CaixaModulo.Conexao.State = ConnectionState.Closed Then CaixaModulo.Conexao.Open()
                            If ws_erro = "0" Then
                                Try
                                    If ModuloGeral.TipoBcoDados = "SQL" Then
                                        CaixaModulo.MySql = "Delete  from pedidos where número = ?"
                                    Else
                                        CaixaModulo.MySql = "Delete *  from pedidos where número = ?"
                                    End If


                                    CaixaModulo.cmd = New OleDb.OleDbCommand(CaixaModulo.MySql, CaixaModulo.Conexao)
                                    CaixaModulo.cmd.Parameters.AddWithValue("?", NumeroPedido)
                                    CaixaModulo.cmd.ExecuteNonQuery()
                                    MeuLog.log(String.Format(Now & " - PDV - Pedido excluido: " & NumeroPedido), App_Path() & "LOGPDV.dat")
                                    ' PedidoExcluido records that the pedidos delete ran without
                                    ' error. The online refund below requires it together with
                                    ' ws_erro "0".
                                    PedidoExcluido = True

                                Catch ex As Exception
                                    ws_erro = "1"
                                    MeuLog.log(String.Format(Now & " - PDV - Erro ao excluir pedido: " & NumeroPedido & " " & Err.Description), App_Path() & "LOGPDV.dat")
                                    MsgBox("Erro excluindo registro em pedidos: " & Err.Description)
                                End Try

                                If ws_erro = "0" Then MsgBox("Registro excluído.", MsgBoxStyle.Information)
                            End If


                            'RECEBIMENTOS
                            Try
                                ' The recebimento rows keyed by numorigem are deleted even when an
                                ' earlier step set ws_erro, so receipts can be removed while the
                                ' order remains.
                                If ModuloGeral.TipoBcoDados = "SQL" Then
                                    CaixaModulo.MySql = "delete  from recebimento where numorigem = ?"
                                Else
                                    CaixaModulo.MySql = "delete * from recebimento where numorigem = ?"
                                End If

                                If CaixaModulo.Conexao.State = ConnectionState.Closed Then CaixaModulo.Conexao.Open()
                                CaixaModulo.cmd = New OleDb.OleDbCommand(CaixaModulo.MySql, CaixaModulo.Conexao)
                                CaixaModulo.cmd.Parameters.AddWithValue("?", CStr(NumeroPedido))
                                CaixaModulo.cmd.ExecuteNonQuery()
                                MeuLog.log(String.Format(Now & " - PDV - recebimentos excluidos para o pedido: " & NumeroPedido), App_Path() & "LOGPDV.dat")
                            Catch ex As Exception
                                MeuLog.log(String.Format(Now & " - PDV - Erro excluindo recebimentos do pedido: " & NumeroPedido & " " & Err.Description), App_Path() & "LOGPDV.dat")
                                MsgBox("Erro excluindo recebimentos do pedido: " & NumeroPedido & Err.Description)
                            End Try
                            ' Reloads the orders grid so the deleted order disappears before the
                            ' final filter click.
                            Call chamaDataGridViewPedidos()


                        Else


                            ' This branch deletes nothing, including receipts and balance.
                            MsgBox("Não é Possível Excluir Pedidos Com Status " & CaixaModulo.MyDR.Item("Status") & "", MsgBoxStyle.Information, "ATENÇÃO!")
                        End If
                    End If

                Catch ex As Exception
                    MsgBox("erroL490PP " & Err.Description, MsgBoxStyle.OkOnly, "")

                Finally
                    CaixaModulo.MyDR.Close()
                End Try

                'somar o valor do pedido cancelado no saldo
                If ws_erro = "0" AndAlso
                    PedidoExcluido AndAlso Cantina AndAlso PdvModulo.ws_codcli > 0 Then
                    Try
                        ' The refund runs only for canteen customers with a code above zero and
                        ' only when the order was deleted and no earlier step set ws_erro. It reads the current online
                        ' balance first so the sum is based on the server value.
                        PdvModulo.Saldo = oCreditos.consultarCreditoPorRGM(PdvModulo.ws_codcli)
                        ' The new balance is the online balance plus the order value, turned to
                        ' text with any dot replaced by a comma. For example, 10.5 plus 4.25 gives
                        ' 14.75, sent as "14,75".
                        SaldoAtualizado = (PdvModulo.Saldo + ValorTotalDoPedido).ToString.Replace(".", ",")
                        ' Creditos keeps the service's answer, and the error log below reads its
                        ' saldo only when it is set.
                        Creditos = oCreditos.AtualizarSaldoPorRGM(PdvModulo.ws_codcli, SaldoAtualizado)
                        MsgBox("Saldo anterior: " & FormatNumber(PdvModulo.Saldo, 2) & " saldo atualizado: " & FormatNumber(SaldoAtualizado, 2), MsgBoxStyle.Information)
                        MeuLog.log(String.Format(Now &
                    " - Pedido excluido: " & NumeroPedido & " saldo atualizado: " & SaldoAtualizado), App_Path() & "LOGPDV.dat")

                    Catch EX As Exception
                        ' Setting ws_erro here keeps the online sale from being deleted when the
                        ' balance could not be updated.
                        ws_erro = "1"
                        MsgBox("Erro ao atualizar saldo online, verificar. " & Err.Description)
                        MeuLog.log(String.Format(Now &
                    " - Erro ao atualizar Pedido excluido: " & NumeroPedido & " - Saldo atualizado anterior: " & If(Creditos Is Nothing, "", CStr(Creditos.saldo)) & " saldo atualizado: " & PdvModulo.Saldo & " " & Err.Description), App_Path() & "LOGPDV.dat")
                    End Try

                    If ws_erro = "0" Then
                        Try
                            ' The customer code and order number are written into the query text.
                            ' This runs only after the balance update succeeded.
                            oVendas.ExecutarConsulta("delete from vendas where a_rgm=" & PdvModulo.ws_codcli & " and pedido=" & NumeroPedido)
                        Catch EX As Exception
                            MsgBox("Erro ao excluir pedido online, verificar. " & Err.Description)
                            MeuLog.log(String.Format(Now &
                    " - Erro ao excluir pedido online: " & NumeroPedido & " " & Err.Description), App_Path() & "LOGPDV.dat")
                        End Try

                    End If

                End If
                ' Reached only when VerificarDataDoCaixa returned True. It reloads the grid
                ' through the filter button's handler.
                Me.BotãoFiltrar.PerformClick()
            End If

        End Sub

        ''' <summary>
        ''' Deletes the cash-register and receipt rows for the current grid row without touching the
        ''' pedidos table or stock. Unlike DeletarPedido, the ini check has no exception for
        ''' cancelled rows.
        ''' </summary>
        Sub DeletarCaixa()

            If CaixaModulo.Fu_le_Meuini("PDV", "PermitirExcluirPedidos", 3).Trim().ToUpper() = "N" Then
                FrmSenha.ShowDialog()
                If PdvModulo.ValidaSenha = False Then Exit Sub
            End If

            If CaixaModulo.Conexao.State = ConnectionState.Closed Then
                CaixaModulo.Conexao = New OleDb.OleDbConnection(PdvModulo.ConnectionString)
                CaixaModulo.Conexao.Open()
            End If
            Dim NumeroPedido As Double
            NumeroPedido = DataGridProcuraPed.CurrentRow.Cells(0).Value
            ' When VerificarDataDoCaixa returns False, the date of the first Caixax entry must
            ' match the filter's start date. On SQL Server a mismatch always blocks the deletion,
            ' while on Access a valid password lets it go on.
            If Not VerificarDataDoCaixa(NumeroPedido) Then
                If ModuloGeral.TipoBcoDados = "SQL" Then
                    ' Both sides are compared as text, with the filter date first put through
                    ' ConverteDataSQL so it has the same form as the stored date.
                    If Caixax(0).data <> PdvModulo.ConverteDataSQL(Me.dtDataInicialFiltro.Value.ToShortDateString) Then
                        MsgBox("Operação não permitida para esta data.", MsgBoxStyle.Information)
                        Exit Sub
                    End If
                Else
                    If Caixax(0).data.ToShortDateString <> Me.dtDataInicialFiltro.Value.ToShortDateString Then
                        FrmSenha.ShowDialog()
                        If PdvModulo.ValidaSenha = False Then
                            MsgBox("Operação não permitida para esta data: " & Caixax(0).data.ToShortDateString & " - " & Me.dtDataInicialFiltro.Value.ToShortDateString, MsgBoxStyle.Information)
                            Exit Sub
                        End If
                    End If
                End If
            End If
            ' Sangria and saldo rows are deleted by date and lançamento, and then the method ends,
            ' so the order lookup below is skipped. For example, recebimento "Sangria caixa"
            ' matches after ToUpper.
            If DataGridProcuraPed.CurrentRow.Cells("recebimento").Value.ToString.ToUpper.Contains("SANGRIA") Or
                DataGridProcuraPed.CurrentRow.Cells("recebimento").Value.ToString.ToUpper.Contains("SALDO") Then


                ' Closes the shared connection and replaces it with a new one, so any earlier reader
                ' on it is no longer used.
                CaixaModulo.Conexao.Close()
                ' A fresh connection is opened before the delete, so any reader left on the old
                ' one is not shared.
                CaixaModulo.Conexao = New OleDb.OleDbConnection(PdvModulo.ConnectionString)

                If CaixaModulo.Conexao.State = ConnectionState.Closed Then CaixaModulo.Conexao.Open()
                Try
                    If ModuloGeral.TipoBcoDados = "SQL" Then
                        ' The date is placed in the SQL text, inside quotes for SQL Server or #
                        ' for Access, and only lançamento is passed as a parameter.
                        CaixaModulo.Sql = "delete  from caixa where data ='" & PdvModulo.ConverteDataSQL(DataGridProcuraPed.CurrentRow.Cells("data").Value) & "' and lançamento=?"
                    Else
                        CaixaModulo.Sql = "delete * from caixa where data =#" & PdvModulo.ConverteData(DataGridProcuraPed.CurrentRow.Cells("data").Value) & "# and lançamento=?"
                    End If

                    CaixaModulo.cmd = New OleDb.OleDbCommand(CaixaModulo.Sql, CaixaModulo.Conexao)
                    CaixaModulo.cmd.CommandText = CaixaModulo.Sql
                    CaixaModulo.cmd.Parameters.AddWithValue("?", DataGridProcuraPed.CurrentRow.Cells("lançamento").Value)
                    CaixaModulo.cmd.ExecuteNonQuery()
                    MeuLog.log(String.Format(Now & " - PDV - excluido documento: " & NumeroPedido), App_Path() & "LOGPDV.dat")

                Catch ex As Exception
                    MeuLog.log(String.Format(Now & " - PDV - excluindo documento: " & NumeroPedido & " " & Err.Description & " " & CaixaModulo.Sql), App_Path() & "LOGPDV.dat")

                    MsgBox("Erro excluindo registro no caixa." & Err.Description)
                    Exit Sub
                End Try
                MsgBox("Registro excluído.", MsgBoxStyle.Information)
                Me.BotãoFiltrar.PerformClick()
                Exit Sub
            End If
            ''Busca Descrição  do pedido

            ListadePedidos = Opedidos.ConsultarPedido(NumeroPedido)
            If Not ListadePedidos Is Nothing Then

                ' If the first item's product is "00000", the user is sent to the delete-order
                ' option instead. When ConsultarPedido returns Nothing, the deletion goes on.
                If ListadePedidos(0).produto = "00000" Then
                    MsgBox("Selecionar a opção excluir pedido.", MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If

            '''EXCLUIR CAIXA-------------------------------------
            CaixaModulo.Conexao.Close()
            CaixaModulo.Conexao = New OleDb.OleDbConnection(PdvModulo.ConnectionString)

            If CaixaModulo.Conexao.State = ConnectionState.Closed Then CaixaModulo.Conexao.Open()
            Try
                If ModuloGeral.TipoBcoDados = "SQL" Then
                    ' SQL Server matches the number on documento, while Access matches it on
                    ' recebimento. Both are limited to the row's date.
                    CaixaModulo.Sql = "delete  from caixa where data ='" & PdvModulo.ConverteDataSQL(DataGridProcuraPed.CurrentRow.Cells("data").Value) & "' and documento=?"
                Else
                    CaixaModulo.Sql = "delete * from caixa where data =#" & PdvModulo.ConverteData(DataGridProcuraPed.CurrentRow.Cells("data").Value) & "# and  recebimento =?"
                End If

                CaixaModulo.cmd = New OleDb.OleDbCommand(CaixaModulo.Sql, CaixaModulo.Conexao)
                CaixaModulo.cmd.CommandText = CaixaModulo.Sql
                CaixaModulo.cmd.Parameters.AddWithValue("?", CStr(NumeroPedido))
                CaixaModulo.cmd.ExecuteNonQuery()
                MeuLog.log(String.Format(Now & " - PDV - excluido documento: " & NumeroPedido), App_Path() & "LOGPDV.dat")

            Catch ex As Exception
                MeuLog.log(String.Format(Now & " - PDV - excluindo documento: " & NumeroPedido & " " & Err.Description & " " & CaixaModulo.Sql), App_Path() & "LOGPDV.dat")

                MsgBox("Erro excluindo registro no caixa." & Err.Description)
                ' A failed caixa delete stops the method before any receipts are removed.
                Exit Sub
            End Try
            'EXCLUIR RECEBIMENTO
            Try
                If ModuloGeral.TipoBcoDados = "SQL" Then
                    CaixaModulo.MySql = "delete  from recebimento where numorigem = ?"
                Else
                    CaixaModulo.MySql = "delete * from recebimento where numorigem = ?"
                End If

                If CaixaModulo.Conexao.State = ConnectionState.Closed Then CaixaModulo.Conexao.Open()
                CaixaModulo.cmd = New OleDb.OleDbCommand(CaixaModulo.MySql, CaixaModulo.Conexao)
                CaixaModulo.cmd.Parameters.AddWithValue("?", CStr(NumeroPedido))
                CaixaModulo.cmd.ExecuteNonQuery()

                ' The log also records the current ws_FormaPagamento next to the order number.
                MeuLog.log(String.Format(Now & " - recebimentos excluidos para o pedido: " & NumeroPedido & " forma de pagamento atual: " & ws_FormaPagamento), App_Path() & "LOGPDV.dat")

            Catch ex As Exception
                MeuLog.log(String.Format(Now & " Erro excluindo recebimento do pedido: " & NumeroPedido), App_Path() & "LOGPDV.dat")
                MsgBox("Erro excluindo documento do pedido: " & NumeroPedido & Err.Description)
                Exit Sub
            End Try

            ' Reached only when both deletes succeeded, because each failure exits early.
            MsgBox("Registro excluído.", MsgBoxStyle.Information)

            Me.BotãoFiltrar.PerformClick()

        End Sub


        ''' <summary>
        ''' Reloads the grids for the checked radio button. The checks run in a fixed order, and the
        ''' first checked one wins. WS_Opção is reset and the items grid is cleared before any
        ''' reload.
        ''' </summary>
        Private Sub Button1_Click(sender As Object, e As EventArgs) Handles BotãoFiltrar.Click
            CaixaModulo.WS_Opção = ""

            Me.DataGridViewItens.DataSource = Nothing
            ' Val returns 0 for empty or non-numeric text, so "" or "abc" becomes "500". Text such
            ' as "20 x" gives 20 and is left as it is.
            If Val(Me.ComboFiltro.Text) = 0 Then Me.ComboFiltro.Text = "500"
            If RadioSAT.Checked Then
                Call chamaDataGridViewSAT()
                Exit Sub
            End If

            If radioPedidos.Checked Then
                Call chamaDataGridViewPedidos()
                Exit Sub
            End If
            If RadioResumo.Checked Then
                Call chamaDataGridViewCaixa()
                Exit Sub
            End If
            If RadioComandasAberto.Checked Then
                Call chamaDataGridComandasAberto()
                Exit Sub
            End If
            If RadioPedidosRecebidos.Checked Then
                Call chamaDataGridPedidosRecebidos()
                Exit Sub
            End If

            If radioDevolução.Checked Then
                Call chamaDataGridPedidosDevolvidos()
                Exit Sub
            End If


        End Sub



        ''' <summary>
        ''' Clicking the label clears the status selection so that no status is chosen.
        ''' </summary>
        Private Sub Label6_Click(sender As Object, e As EventArgs) Handles Label6.Click
            Me.ComboStatus.SelectedIndex = -1
        End Sub


        ''' <summary>
        ''' Clears the classification filter and hides its search combo, label text and search box,
        ''' so no leftover filter value stays on screen.
        ''' </summary>
        Private Sub Label7_Click(sender As Object, e As EventArgs) Handles Label7.Click
            Me.cboxFiltroClass.SelectedIndex = -1
            Me.ComboProcura.Visible = False
            lblFiltro.Text = ""
            Me.txtFiltroProcura.Visible = False
        End Sub

    End Class
End Namespace
