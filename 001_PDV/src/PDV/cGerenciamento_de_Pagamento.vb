' Finishes a paid sale at the point of sale. It checks that the chosen payment form has a type
' set, writes a credit entry to the cash table, lowers product stock, marks the order as received,
' offers a fiscal coupon and resets the payment screen. The methods share module-level state
' (Conexao, cmd, Sql, MySql, Contador and the payment fields filled by the receipt screen), so
' each call overwrites the command and SQL text left by the one before. The methods ending in
' OutEMP repeat work on a second company's database, whose folder is read from the INI key
' "conexao2"/"pasta". When that value is empty they do nothing.
Imports System.Data.OleDb
Imports System.Drawing.Color
Imports System.IO

Namespace Pdv
Public Class cGerenciamento_de_Pagamento

    ''' <summary>
    ''' Order number used as Documento and Pedidos in the cash entry, in the status update and in
    ''' every log line.
    ''' </summary>
    Private UltimoPedido As String = String.Empty
    Private ultimoCliente As String = String.Empty
    Private fpRepresentante As String = String.Empty
    Private fpComissRepressentante As String = String.Empty
    Private fpComissVendedor As String = String.Empty
    Private fpTipoPed As String = String.Empty


    ''' <summary>
    ''' Looks up the payment form named in column 0 of the grid's current row. It returns False,
    ''' shows a message and sets TipoDocumento to 0 when that row's Tipo is blank. The message text
    ''' depends on whether Documento is also blank.
    ''' </summary>
    Public Function VerificaFormaPagamento() As Boolean
        With TelaRecebimento
            If Conexao.State = ConnectionState.Closed Then Conexao.Open()
            Sql = "select Tipo,Documento from Formapagto where descriçãopagto = ?"
            cmd = New OleDbCommand(Sql, Conexao)
            cmd.Parameters.AddWithValue("@descricao", "" & .DataGridViewTelaRecebimento.CurrentRow.Cells(0).Value)
            ' With CommandBehavior.CloseConnection, closing MyDR on the False paths also closes
            ' Conexao. The True path closes Conexao directly.
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            ' Because of AndAlso, a description with no matching row falls to the Else branch and
            ' is accepted as valid, the same as a row whose Tipo is filled.
            If MyDR.Read AndAlso Trim("" & MyDR("tipo")) = "" Then
                If Trim("" & MyDR("Documento")) = "" Then
                    MsgBox("Por Favor Selecionar o  ""Tipo"" e ""Documento"" de Pagamento em Formas De Pagamentos!", vbInformation + vbOKOnly + vbDefaultButton1, "Atenção")
                    TipoDocumento = 0
                    MyDR.Close()
                    Return False
                Else
                    MsgBox("Por Favor Selecionar o  ""Tipo"" de Pagamento em Formas De Pagamentos!", vbInformation + vbOKOnly + vbDefaultButton1, "Atenção")
                    TipoDocumento = 0
                    MyDR.Close()
                    Return False
                End If
            Else
                If Conexao.State = ConnectionState.Open Then Conexao.Close()
                Return True
            End If
        End With
    End Function

    ''' <summary>
    ''' Takes the next Lançamento number, builds a text note from the payment type and inserts one
    ''' credit ('C') row into Caixa. It does not open Conexao itself, so the connection must already
    ''' be open. If reading the maximum fails, it returns before inserting anything.
    ''' </summary>
    Private Sub InserePedidosNoCaixa()

        'Verificando qual é o Codigo do Ultimo Lançamento

        Try
            MySql = " select max(Lançamento) as [CodigoMax]from Caixa "
            cmd = New OleDbCommand(MySql, Conexao)
            MyDrCódigo = cmd.ExecuteReader()
            If MyDrCódigo.Read Then
                ' With a highest Lançamento of 157, the new entry is 158. On an empty table MAX
                ' gives NULL, which counts as 0, so the new entry is 1.
                If IsDBNull(MyDrCódigo("CodigoMax")) Then
                    Contador = 1
                Else
                    Contador = MyDrCódigo("CodigoMax") + 1
                End If
            End If
            ' The reader must be closed before the INSERT below runs. An OleDb connection allows
            ' only one open reader, so the insert would fail on the same Conexao otherwise.
            MyDrCódigo.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try


        Dim ObsCaixa As String = String.Empty

        ' The note depends on the type code. A code other than DIN, CTC, CHE or OUT leaves
        ' ObsCaixa empty, and the row is still inserted. Values use two decimals with thousands
        ' grouping.
        If TipoDoPagtoTelaRecebimento = "DIN" Then
            ObsCaixa = "Pago em " & DescriDePagtoTelaRecebimento & " no Valor de R$ " & Format(ValorPagtoTelaRecebimento, "###,##0.00") & ""
        ElseIf TipoDoPagtoTelaRecebimento = "CTC" Then
            ' An empty installment count becomes 1, so the full value is shown once. For example,
            ' 300 paid by card in 3 installments gives "em 3x de R$ 100,00".
            If VezesDeParcelas = "" Then VezesDeParcelas = 1
            ObsCaixa = "Pago em  " & DescriDePagtoTelaRecebimento & " em " & VezesDeParcelas & "x de R$ " & Format(ValorPagtoTelaRecebimento / VezesDeParcelas, "###,##0.00") & " "
        ElseIf TipoDoPagtoTelaRecebimento = "CHE" Then
            ' The same rule applies to cheques: 450 in 2 cheques gives "em 2x de R$ 225,00", and
            ' an empty count gives one cheque of 450.
            If VezesParcelasCheque = "" Then VezesParcelasCheque = 1
            ObsCaixa = "Pago em  " & DescriDePagtoTelaRecebimento & " em " & VezesParcelasCheque & "x de R$ " & Format(ValorPagtoTelaRecebimento / VezesParcelasCheque, "###,##0.00") & " "
        ElseIf TipoDoPagtoTelaRecebimento = "OUT" Then
            ObsCaixa = "Pago em " & DescriDePagtoTelaRecebimento & " de R$ " & Format(ValorPagtoTelaRecebimento, "###,##0.00") & ""
        End If

        Try
            ' Banco, Agência and Movto are written as '0' and DC as 'C'. The remaining values come
            ' from the ? placeholders.
            Sql = "INSERT INTO Caixa(lançamento, Data, DC, Banco, Agência, Vencto, Recebimento, Movto, Documento, Pedidos, Valor,Obs)"
            Sql = Sql & " values (? ,? ,'C', '0', '0', ?, ?, "
            Sql = Sql & " '0', ?, ?, ?, ?)"

            ' OleDb binds ? placeholders by position, not by parameter name, so the order of the
            ' AddWithValue calls must match the order of the columns in the VALUES list.
            cmd = New OleDbCommand(Sql, Conexao)
            cmd.Parameters.AddWithValue("@lancamento", Contador)
            ' Data and Vencto both get today's date as text in the current culture's format.
            cmd.Parameters.AddWithValue("@data", CStr(Today))
            cmd.Parameters.AddWithValue("@vencto", CStr(Today))
            cmd.Parameters.AddWithValue("@recebimento", "" & DescriDePagtoTelaRecebimento)
            cmd.Parameters.AddWithValue("@documento", UltimoPedido)
            cmd.Parameters.AddWithValue("@pedidos", UltimoPedido)
            cmd.Parameters.AddWithValue("@valor", CStr(ValorPagtoTelaRecebimento))
            cmd.Parameters.AddWithValue("@obs", ObsCaixa)
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox("Erro Ao Gravar No Caixa: " & ex.Message, vbCritical, "Erro")
        End Try

    End Sub
    ''' <summary>
    ''' Runs an INSERT built by the caller against the second company's receber01.mdb. It falls back
    ''' to emp01.mdb when that file is absent from the configured folder. Errors are shown in a
    ''' message box, and the Finally block closes the connection on every path.
    ''' </summary>
    Public Sub insereRecebimentoOutEmp(sqlReceb2 As String)
        Dim Conexao2 As String = Fu_le_Meuini("conexao2", "pasta", 100)
        Dim PathConexao2 As String = String.Empty
        Dim ConexaoOutEMP As New OleDbConnection

        Try
            If Conexao2 <> "" Then
                If File.Exists(Conexao2 + "\receber01.mdb") Then
                    PathConexao2 = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Conexao2 & "\receber01.mdb;User Id=admin;Password=;"
                Else
                    PathConexao2 = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Conexao2 & "\emp01.mdb;User Id=admin;Password=;"
                End If
                ConexaoOutEMP = New OleDbConnection(PathConexao2)
                ' Logs before and after the command. In LOGPDV.dat, a start line with no matching
                ' "Gravou" line marks a failed insert.
                log(Now & " Empresa2 - Inicia Inserção do Pedido: " & UltimoPedido & " No Recebimento", App_Path() & "LOGPDV.dat")

                If ConexaoOutEMP.State = ConnectionState.Closed Then
                    ConexaoOutEMP.Open()
                End If
                cmd = New OleDbCommand(sqlReceb2, ConexaoOutEMP)
                'Grava Cadastro na Tabela Recebimento da EMPRESA2
                cmd.ExecuteNonQuery()
                log(Now & " Empresa2 - Gravou Recebimento, Pedido: " & UltimoPedido, App_Path() & "LOGPDV.dat")
                If ConexaoOutEMP.State = ConnectionState.Open Then ConexaoOutEMP.Close()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If ConexaoOutEMP.State = ConnectionState.Open Then ConexaoOutEMP.Close()
        End Try
    End Sub
    'Método da baixa do Estoque
    Public Sub Baixa_De_Estoque(NumProd As String, qteSaida As String)
        ' Reads current stock as estoque_anterior + entradas - saídas, adds qteSaida to saídas and
        ' writes the result back, then repeats the same step for the second company. For example,
        ' with anterior 10, entradas 5 and saídas 3, the current stock is 12. Selling "2" sets
        ' saídas to 5 and logs 10. Uses the shared Conexao without opening it.
        Try
            MySql = "select saídas, estoque_anterior + entradas - saídas as  EstoqAtual from produtos where estoque_codigo = ?"
            cmd = New OleDbCommand(MySql, Conexao)
            cmd.Parameters.AddWithValue("@codigo", "" & NumProd)
            Dim MyDrEstoque As OleDbDataReader = cmd.ExecuteReader
            If MyDrEstoque.Read Then
                Dim EstoqAtual As String = MyDrEstoque("EstoqAtual")
                log(Now & " Empresa 1 |Prod: " & NumProd & " |Estq Atual: " & EstoqAtual & " |Sai do Estoque: " & qteSaida, App_Path() & "LOGPDV.dat")
                Dim SaidaStoq As String = String.Empty
                ' The numeric saídas plus the string qteSaida is a numeric sum in VB, since the
                ' string is converted to Double. For example, 3 + "2" gives 5.
                SaidaStoq = MyDrEstoque("saídas") + qteSaida
                Sql = "update produtos set saídas = ? where estoque_codigo = ?"
                Try
                    ' The reader is closed before the same command and connection are reused for
                    ' the UPDATE, because only one reader may be open on the connection.
                    MyDrEstoque.Close()
                    cmd.CommandText = Sql
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@saidas", SaidaStoq)
                    cmd.Parameters.AddWithValue("@codigo", "" & NumProd)
                    cmd.ExecuteNonQuery()

                Catch ex As Exception
                    log(Now & " Erro ao atualizar saídas do produto: " & NumProd & " | Pedido:" & UltimoPedido, App_Path() & "LOGPDV.dat")
                    MsgBox(ex.Message)
                End Try
                ' The post-sale figure is worked out from the earlier read, not read back from the
                ' table. It is still logged, and the second company is still updated, when the
                ' UPDATE above fails, because the inner Catch only reports the error.
                log(Now & " Empresa 1 |Prod: " & NumProd & " |Estq Atual pós baixa: " & EstoqAtual - qteSaida, App_Path() & "LOGPDV.dat")

                'Efetua a baixa de estoque da outra empresa
                BaixaEstoqueOutEMP(NumProd, qteSaida)
                SaidaStoq = ""
            Else
                ' An unknown product code changes nothing, and the second company's stock is not
                ' touched.
                MyDrEstoque.Close()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs a movement INSERT built by the caller in the second company's movto01.mdb, or in
    ''' emp01.mdb when that file is missing. The product, order, quantity and value arguments are
    ''' used only in log lines.
    ''' </summary>
    Public Sub InsereMovtoOutEMP(sqlMovtoOut As String, produto As String, numPed As String, Qte As String, Valor As String)
        'Verifica se o PATH da empresa 2 foi preenchido no INI e atribui em uma String
        Dim Conexao2 As String = Fu_le_Meuini("conexao2", "pasta", 100)
        Dim PathConexao2 As String = String.Empty
        'Cria uma nova conexão com o PATH especificado pelo INI
        Dim ConexaoOutEMP As New OleDbConnection

        Try
            If Conexao2 <> "" Then
                If File.Exists(Conexao2 + "\movto01.mdb") Then
                    PathConexao2 = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Conexao2 & "\movto01.mdb;User Id=admin;Password=;"
                Else
                    PathConexao2 = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Conexao2 & "\emp01.mdb;User Id=admin;Password=;"
                End If
                ConexaoOutEMP = New OleDbConnection(PathConexao2)

                'Abre a conexão com a outra empresa
                If ConexaoOutEMP.State = ConnectionState.Closed Then
                    ConexaoOutEMP.Open()
                End If
                log(Now & " Gravando Movimento Empresa 2 - Produto: " & produto & " | Pedido: " & numPed & " | Qte: " & Qte & " Valor: " & Valor, App_Path() & "LOGPDV.dat")
                'Exec SQL - Inserção do movimento via Recebimento
                cmd = New OleDbCommand(sqlMovtoOut, ConexaoOutEMP)
                cmd.ExecuteNonQuery()
                log(Now & " Gravou Movimento Empresa 2 - Produto: " & produto, App_Path() & "LOGPDV.dat")
                If ConexaoOutEMP.State = ConnectionState.Open Then ConexaoOutEMP.Close()
            End If
        Catch ex As Exception
            log(Now & " Erro ao gravar movimento Empresa 2 - Produto: " & produto & " | Pedido: " & numPed, App_Path() & "LOGPDV.dat")
            MsgBox(ex.Message)
        Finally
            If ConexaoOutEMP.State = ConnectionState.Open Then ConexaoOutEMP.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Second-company version of the stock step in Baixa_De_Estoque, with the same formula and
    ''' update. Its parameters have no declared type, so they arrive as Object and the arithmetic is
    ''' late-bound.
    ''' </summary>
    Public Sub BaixaEstoqueOutEMP(numProd, qteSaidaProd)
        'Verifica se o PATH da empresa 2 foi preenchido no INI e atribui em uma String
        Dim Conexao2 As String = Fu_le_Meuini("conexao2", "pasta", 100)
        Dim PathConexao2 As String = String.Empty
        'Cria uma nova conexão com o PATH especificado pelo INI
        Dim ConexaoOutEMP As New OleDbConnection

        Try
            If Conexao2 <> "" Then

                ' Unlike the other OutEMP methods, this one always uses emp01.mdb and does not
                ' check for a separate file.
                PathConexao2 = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Conexao2 & "\emp01.mdb;User Id=admin;Password=;"

                ConexaoOutEMP = New OleDbConnection(PathConexao2)

                'Abre a conexão com a outra empresa
                If ConexaoOutEMP.State = ConnectionState.Closed Then
                    ConexaoOutEMP.Open()
                End If

                MySql = "select saídas, estoque_anterior + entradas - saídas as  EstoqAtual from produtos where estoque_codigo = ?"
                ' Replaces the shared cmd and MySql, so Baixa_De_Estoque's command object is not
                ' reused after this call.
                cmd = New OleDbCommand(MySql, ConexaoOutEMP)
                cmd.Parameters.AddWithValue("@codigo", "" & numProd)
                Dim MyDrEstoque As OleDbDataReader = cmd.ExecuteReader
                If MyDrEstoque.Read Then
                    Dim EstoqAtual As String = MyDrEstoque("EstoqAtual")
                    log(Now & " Empresa 2 |Prod: " & numProd & " |Estq Atual: " & EstoqAtual & " |Sai do Estoque: " & qteSaidaProd, App_Path() & "LOGPDV.dat")
                    Dim SaidaStoq As String = String.Empty
                    SaidaStoq = MyDrEstoque("saídas") + qteSaidaProd
                    Sql = "update produtos set saídas = ? where estoque_codigo = ?"
                    MyDrEstoque.Close()
                    cmd.CommandText = Sql
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@saidas", SaidaStoq)
                    cmd.Parameters.AddWithValue("@codigo", "" & numProd)
                    cmd.ExecuteNonQuery()
                    log(Now & " Empresa 2 |Prod: " & numProd & " |Estq Atual pós baixa: " & EstoqAtual - qteSaidaProd & "", App_Path() & "LOGPDV.dat")

                    If ConexaoOutEMP.State = ConnectionState.Open Then ConexaoOutEMP.Close()
                    SaidaStoq = ""
                Else
                    MyDrEstoque.Close()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If ConexaoOutEMP.State = ConnectionState.Open Then ConexaoOutEMP.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Runs a status UPDATE built by the caller in the second company's movto01.mdb, or in
    ''' emp01.mdb when that file is missing.
    ''' </summary>
    Public Sub mudaStatusOutEMP(sqlStatus)
        Dim Conexao2 As String = Fu_le_Meuini("conexao2", "pasta", 100)
        Dim PathConexao2 As String = String.Empty
        Dim ConexaoOutEMP As New OleDbConnection
        Try
            If Conexao2 <> "" Then
                If File.Exists(Conexao2 + "\movto01.mdb") Then
                    PathConexao2 = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Conexao2 & "\movto01.mdb;User Id=admin;Password=;"
                Else
                    PathConexao2 = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & Conexao2 & "\emp01.mdb;User Id=admin;Password=;"
                End If
                ConexaoOutEMP = New OleDbConnection(PathConexao2)
                If ConexaoOutEMP.State = ConnectionState.Closed Then
                    ConexaoOutEMP.Open()
                End If
                cmd = New OleDbCommand(sqlStatus, ConexaoOutEMP)
                cmd.ExecuteNonQuery()
                If ConexaoOutEMP.State = ConnectionState.Open Then ConexaoOutEMP.Close()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If ConexaoOutEMP.State = ConnectionState.Open Then ConexaoOutEMP.Close()
        End Try
    End Sub

    ''' <summary>
    ''' With the SAT equipment active, a coupon is generated through GerandoCFe after asking the
    ''' user, or automatically when asking is off and automatic printing is on. Without SAT, only an
    ''' INI value of "N" for ImpressaoManualCFe leads to an offer of a manual coupon, and only when
    ''' asking is on. The success message follows in every branch.
    ''' </summary>
    Public Sub Metodo_de_Impressao_Fiscal()

        If mVariaveisConfig.SATEcfAtivo = "S" Then   'Verifica se o Equipamento CF-e está Ligado ou Desligado
            If mVariaveisConfig.PerguntarImprimirCFe = "S" Then
                If MsgBox("Deseja imprimir Cupom Fiscal ?", vbQuestion + vbYesNo + vbDefaultButton1, "CFe-SAT") = vbYes Then
                    'número do documento venda CFe recebe UltimoPedido, ou o primeiro dos pedidos recebidos juntos
                    GerandoCFe()
                End If
            ElseIf mVariaveisConfig.PerguntarImprimirCFe = "N" Then
                If mVariaveisConfig.ImpressaoAutoSAT = "S" Then
                    GerandoCFe()
                End If
            End If
        Else
            Dim UltVenda As String = Fu_le_Meuini("Caixa", "ImpressaoManualCFe", 3)
            If UltVenda = "" Then
                ' A missing key is saved as "S", so later runs find it. With "S", this run offers
                ' no manual coupon.
                WritePrivateProfileString("Caixa", "ImpressaoManualCFe", "S", ArquivoIni)
                UltVenda = "S"
            End If
            If UltVenda = "N" Then
                mVariaveis.ImpManual = "N"
                If mVariaveisConfig.PerguntarImprimirCFe = "S" Then
                    If MsgBox("Deseja imprimir Cupom Fiscal ?", vbQuestion + vbYesNo + vbDefaultButton1, "CFe-SAT") = vbYes Then
                        Dim v_FiscAutoManual As New cImpressao
                        v_FiscAutoManual.BuscaDadosManual()
                    End If
                End If
            End If
        End If

        ' The amount shown comes from the receipt screen's fixed total text, not from
        ' ValorPagtoTelaRecebimento.
        MsgBox("Pedido N° " & UltimoPedido & " No Valor De R$ " & TelaRecebimento.txtValorTotalFixo.Text & " Recebido Com Sucesso!", vbInformation + vbOKOnly + vbDefaultButton1, "Garmevio Caixa")

    End Sub


    ''' <summary>
    ''' Sets status '1' on the local order row for UltimoPedido, opening and closing Conexao itself.
    ''' </summary>
    Public Sub Mudando_Status()
        'Mudando o Status ...
        Try
            If Conexao.State = ConnectionState.Closed Then Conexao.Open()
            Sql = "update pedidos set status = '1' where número = ?"
            cmd = New OleDbCommand(Sql, Conexao)
            cmd.Parameters.AddWithValue("@numero", "" & UltimoPedido)
            cmd.ExecuteNonQuery()

            If Conexao.State = ConnectionState.Open Then Conexao.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the cash-screen labels, the payment amounts and the receipt screen, then rebuilds the
    ''' payment grid. The grid must have a current row, or writing to cell 1 fails.
    ''' </summary>
    Public Sub Limpando_Dados()
        'Limpando os dados
        With Caixa
            .LabelValorTotal.Text = "0,00"
            .Labelrecebimento.Text = "0,00"
            .Labelrecebimento.ForeColor = Blue
            .Labelrecebimento.Text = "0,00"
        End With


        'Zerando Formas de Pagamento 
        Try
            If Conexao.State = ConnectionState.Closed Then Conexao.Open()
            ' The statement has no WHERE clause, so Valor is zeroed on every payment form, not
            ' just the one used.
            Sql = "update formapagto set Valor = 0"
            cmd = New OleDbCommand(Sql, Conexao)
            cmd.ExecuteNonQuery()
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        Catch ex As Exception
            MsgBox("Erro ao Limpar a tabela FormaPagto: " & ex.Message, vbCritical, "Erro")
        End Try

        'Desabiltando/Habilitando Objetos
        With TelaRecebimento
            .txtRecebido.Text = ""
            .DataGridViewTelaRecebimento.CurrentRow.Cells(1).Value = "0,00"
            .cmdConfirmarPagamento.Enabled = False
            .txtRecebido.ForeColor = Black
            .LabelTituloRecebido.ForeColor = Black
        End With

        AddPagto1xCTC = 0
        AddPagto1xDIN = 0
        AddPagto1xCHE = 0
        AddPagto1xOUT = 0

        ' Set before GridPagamento runs, so the grid rebuild sees the flag.
        LimparAoDoubleClick = 1
        TelaRecebimento.GridPagamento()
    End Sub

End Class
End Namespace
