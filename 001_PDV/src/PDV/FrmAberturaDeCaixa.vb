' Opens or closes the cash register. The shared WS_Opção flag chooses which, and the amount comes
' from txtSaldoinicial. For a closing, Load pre-fills the box with today's cash balance. Pressing
' Enter sends the typed value to SaldoInicial or Fechamento. Each of these computes the next
' Lançamento number, inserts a Caixa row through positional OleDb parameters, prints a slip and
' writes to LOGPDV.dat. Both share the module-level Conexao, cmd, MyDR and Sql variables, so each
' opens its own connection and closes it when done.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft
Imports System.Data.OleDb
Imports System.Threading
Imports System.Windows.Forms

Namespace Pdv
Public Class FrmAberturaDeCaixa

    ''' <summary>
    ''' Used only in Load to fetch the company record for CódigoDaEmpresa, which replaces Empresa
    ''' below.
    ''' </summary>
    Dim Oempresa As New BLL.Empresa
    ''' <summary>
    ''' Its Fantasia value heads the printed slips and their document names.
    ''' </summary>
    Dim Empresa As New Model.Empresa
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSaldoinicial.TextChanged

    End Sub
    ''' <summary>
    ''' Only Enter acts. It strips thousand separators, then runs the closing or opening path and
    ''' closes the form.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSaldoinicial.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Removing "." first turns "1.234,56" into "1234,56". The SQL path later swaps the
            ' comma for a dot, giving "1234.56".
            txtSaldoinicial.Text = txtSaldoinicial.Text.Replace(".", "")
            If WS_Opção = "Fechamento" Then
                If txtSaldoinicial.Text = "" Then
                    ' An empty box records a zero-valued closing instead of failing on the insert.
                    txtSaldoinicial.Text = 0
                End If

                Fechamento()
                Me.Close()
            Else
                ' An empty opening needs confirmation, and only Yes inserts the row. Either way,
                ' the form waits one second, calls Caixa.VerificarAberturaCaixa and closes.
                If txtSaldoinicial.Text = "" Then
                    txtSaldoinicial.Text = 0

                    Dim Result As Integer
                    Result = MsgBox("Iniciar o Caixa Com Valor de R$ 0,00 ?", vbQuestion + vbYesNo, "Abre o Caixa?")
                    If Result = vbYes Then
                        SaldoInicial()
                    End If
                    Thread.Sleep(1000)
                    Caixa.VerificarAberturaCaixa()


                    Me.Close()
                Else
                    SaldoInicial()
                    Caixa.VerificarAberturaCaixa()
                    If txtSaldoinicial.Text.Trim = "" Then
                        txtSaldoinicial.Text = 0
                    End If
                    Dim valorInicial As Double = txtSaldoinicial.Text
                    Me.Close()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Records the opening balance as a credit ('C') row with Recebimento 'Saldo Inicial' and movto
    ''' '0'. Fechamento later looks for exactly these values when it marks the row as closed.
    ''' </summary>
    Private Sub SaldoInicial()

        log(Now & " Abrindo Caixa ", App_Path() & "LOGPDV.dat")

        Conexao = New OleDb.OleDbConnection(ConnectionString)
        If Conexao.State = ConnectionState.Closed Then Conexao.Open()

        ' The next Lançamento is max + 1: a maximum of 41 gives 42, and an empty table or NULL
        ' maximum gives 1. If the read throws, CodigoMax keeps its Integer default of 0.
        MySql = "select max(Lançamento) as CodigoMax from Caixa "
        Dim CodigoMax As Integer

        Try
            cmd = New OleDb.OleDbCommand(MySql, Conexao)
            MyDR = cmd.ExecuteReader()
            If MyDR.HasRows Then

                If MyDR.Read Then

                    If IsDBNull(MyDR("CodigoMax")) Then
                        CodigoMax = 1
                    Else
                        CodigoMax = MyDR("CodigoMax") + 1
                    End If

                Else
                    CodigoMax = 1
                End If
            Else
                CodigoMax = 1
            End If
            MyDR.Close()
        Catch ex As Exception
            MsgBox("Erro Durante Leitura da Tabela: " & Err.Description & "", MsgBoxStyle.Critical)

        End Try

        If txtSaldoinicial.Text = "" Then txtSaldoinicial.Text = 0

        Dim valorLancamento As String
        ' On SQL the Lançamento column is sent only when the ini key AtualizarLancamentoCaixa
        ' reads "S" after trimming and upper-casing. On other back ends it is always sent, and
        ' dates use the short date format.
        If TipoBcoDados = "SQL" Then
            valorLancamento = txtSaldoinicial.Text.Replace(".", "").Replace(",", ".")
            If Fu_le_Meuini("PDV", "AtualizarLancamentoCaixa", 3).Trim.ToUpper = "S" Then
                Sql = " INSERT INTO Caixa( Data, DC, Recebimento, Valor,documento,banco,agência,vencto,pedidos,movto,valorrecebido,operador,obs,lançamento)"
                ' Data and Vencto both get today's date. Valor, valorrecebido, operador and obs
                ' are the four "?" placeholders.
                Sql = Sql & " values ('" & PdvModulo.ConverteDataSQL(Today) & "' ,'C', 'Saldo Inicial',?,'0',' ',' ','" & ConverteDataSQL(Today) & "',' ','0',?,?,?," & CodigoMax & ")"
            Else
                Sql = " INSERT INTO Caixa( Data, DC, Recebimento, Valor,documento,banco,agência,vencto,pedidos,movto,valorrecebido,operador,obs)"
                Sql = Sql & " values ('" & PdvModulo.ConverteDataSQL(Today) & "' ,'C', 'Saldo Inicial',?,'0',' ',' ','" & ConverteDataSQL(Today) & "',' ','0',?,?,?)"

            End If
        Else
            valorLancamento = txtSaldoinicial.Text
            Sql = " INSERT INTO Caixa(lançamento, Data, DC, Recebimento, Valor,documento,banco,agência,vencto,pedidos,movto,valorrecebido,operador,obs)"
            Sql = Sql & " values (" & CodigoMax & " ,'" & FormatDateTime(Today, DateFormat.ShortDate) & "' ,'C', 'Saldo Inicial',?,'0',' ',' ','" & FormatDateTime(Today, DateFormat.ShortDate) & "',' ','0',?,?,?)"
        End If
        Try

            cmd = New OleDb.OleDbCommand(Sql, Conexao)
            ' OleDb binds "?" by position, so the order must match the placeholders: amount twice,
            ' then operator code for operador and operator name for obs.
            AdicionarParametros(cmd, valorLancamento, valorLancamento, CStr(CódigoOperador), CStr(NomeOperador))
            cmd.ExecuteNonQuery()

            ' The slip and status update are reached only if the insert succeeded; an insert error
            ' jumps straight to the outer Catch.
            Dim Print As New Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer
            Print.DocumentName = "Abertura de Caixa -" & Empresa.Fantasia & "-" & Format(Date.Today, "dd/MM/yyyy").Replace("/", "-") & "-" & TimeOfDay.ToShortTimeString.Replace(":", "")
            Print.FontName = "Courier New"
            Print.FontBold = True
            Print.Print(Empresa.Fantasia)
            Print.Print("------------------------------------------")
            Print.Print()
            Print.Print("Abertura de Caixa")
            Print.Print("Data: " & Today & " - " & TimeOfDay)
            Print.Print("Operador  : " & NomeOperador)
            ' FormatNumber renders the typed text with two decimals, e.g. "150" prints as 150,00
            ' under a comma-decimal culture.
            Print.Print("Valor     : " & FormatNumber(txtSaldoinicial.Text, 2))
            Print.Print()
            Print.Print("------------------------------------------")
            Print.Print()
            Print.EndDoc()

            ' Sets Retiradat on every status row, since there is no WHERE clause. SQL gets a
            ' converted string date and the other back end a #MM/dd/yyyy# literal.
            If ModuloGeral.TipoBcoDados = "SQL" Then
                Sql = " update status set Retiradat='" & PdvModulo.ConverteDataSQL(Today) & "'"
            Else
                Sql = " update status set Retiradat=#" & Format(Today, "MM/dd/yyyy") & "#"
            End If
            ' Its own Try keeps a status update failure from hiding the success message and log
            ' entry that follow.
            Try

                cmd = New OleDb.OleDbCommand(Sql, Conexao)
                cmd.ExecuteNonQuery()

            Catch ex As Exception
                MsgBox("Erro Durante abertura de caixa: " & ex.Message.ToString, MsgBoxStyle.Critical, "Garmevio")
            End Try

            MsgBox("Operação concluída.", MsgBoxStyle.Information)
            log(Now & " Caixa aberto, Saldo: " & txtSaldoinicial.Text, App_Path() & "LOGPDV.dat")
        Catch ex As Exception
            MsgBox("Erro Durante abertura de caixa: " & ex.Message.ToString, MsgBoxStyle.Critical, "Garmevio")
        End Try


        Conexao.Close()

    End Sub
    ''' <summary>
    ''' Adds each value as an unnamed "?" parameter in argument order, which is what positional
    ''' OleDb placeholders require.
    ''' </summary>
    Private Sub AdicionarParametros(ByVal comando As OleDb.OleDbCommand, ByVal ParamArray valores() As Object)
        For Each valor As Object In valores
            comando.Parameters.AddWithValue("?", valor)
        Next
    End Sub
    Private Sub txtSaldoinicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSaldoinicial.KeyPress

        SoNumeros(Asc(e.KeyChar))
        ' Rejects every key except digits, control keys, comma and period, so the box only ever
        ' holds a number with separators.
        If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> ","c AndAlso e.KeyChar <> "."c Then e.Handled = True

    End Sub
    ''' <summary>
    ''' Records the closing as a debit ('D') row whose Recebimento is 'Fechamento-' plus the current
    ''' time, with movto left blank.
    ''' </summary>
    Private Sub Fechamento()

        log(Now & " Fechando Caixa ", App_Path() & "LOGPDV.dat")

        Conexao = New OleDb.OleDbConnection(ConnectionString)
        If Conexao.State = ConnectionState.Closed Then Conexao.Open()

        MySql = "select max(Lançamento) as CodigoMax from Caixa "
        Dim CodigoMax As Integer

        ' Same next-number rule as in SaldoInicial: max + 1, or 1 when the table is empty, and 0
        ' if the read throws.
        Try
            cmd = New OleDb.OleDbCommand(MySql, Conexao)
            MyDR = cmd.ExecuteReader()
            If MyDR.HasRows Then

                If MyDR.Read Then

                    If IsDBNull(MyDR("CodigoMax")) Then
                        CodigoMax = 1
                    Else
                        CodigoMax = MyDR("CodigoMax") + 1
                    End If

                Else
                    CodigoMax = 1
                End If
            Else
                CodigoMax = 1
            End If
            MyDR.Close()
        Catch ex As Exception
            MsgBox("Erro Durante Leitura da Tabela: " & Err.Description & "", MsgBoxStyle.Critical)

        End Try


        If txtSaldoinicial.Text = "" Then txtSaldoinicial.Text = 0

        Dim valorLancamento As String
        If TipoBcoDados = "SQL" Then
            valorLancamento = txtSaldoinicial.Text.Replace(".", "").Replace(",", ".")
            If Fu_le_Meuini("PDV", "AtualizarLancamentoCaixa", 3).Trim.ToUpper = "S" Then
                Sql = " INSERT INTO Caixa( Data, DC, Recebimento, Valor,documento,banco,agência,vencto,pedidos,movto,valorrecebido,operador,obs,lançamento)"
                Sql = Sql & " values ('" & PdvModulo.ConverteDataSQL(Today) & "' ,'D', 'Fechamento-" & TimeOfDay & "',?,'0',' ',' ','" & ConverteDataSQL(Today) & "',' ',' ',?,?,?," & CodigoMax & ")"
            Else
                Sql = " INSERT INTO Caixa( Data, DC, Recebimento, Valor,documento,banco,agência,vencto,pedidos,movto,valorrecebido,operador,obs)"
                Sql = Sql & " values ('" & PdvModulo.ConverteDataSQL(Today) & "' ,'D', 'Fechamento-" & TimeOfDay & "',?,'0',' ',' ','" & ConverteDataSQL(Today) & "',' ',' ',?,?,?)"
            End If
        Else
            valorLancamento = txtSaldoinicial.Text
            Sql = " INSERT INTO Caixa(lançamento, Data, DC, Recebimento, Valor,documento,banco,agência,vencto,pedidos,movto,valorrecebido,operador,obs)"
            Sql = Sql & " values (" & CodigoMax & " ,'" & FormatDateTime(Today, DateFormat.ShortDate) & "' ,'D', 'Fechamento-" & TimeOfDay & "',?,'0',' ',' ','" & FormatDateTime(Today, DateFormat.ShortDate) & "',' ',' ',?,?,?)"

        End If

        ' Unlike the opening, an insert failure here only shows a message. The Saldo Inicial
        ' update, the slip and the log still run.
        Try

            cmd = New OleDb.OleDbCommand(Sql, Conexao)
            AdicionarParametros(cmd, valorLancamento, valorLancamento, CStr(CódigoOperador), CStr(NomeOperador))
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Erro Durante Fechamento de caixa: " & ex.Message.ToString, MsgBoxStyle.Critical, "Garmevio")
        End Try

        If TipoBcoDados = "SQL" Then
            ' Marks today's still-open Saldo Inicial rows (movto '0') for this operator as closed
            ' by setting movto to '1'. The operator code is the only parameter.
            Sql = " update caixa set movto='1' where recebimento ='Saldo Inicial' and data ='" & PdvModulo.ConverteDataSQL(Today) & "' and operador=? and movto='0' "
        Else
            Sql = " update caixa set movto='1' where recebimento ='Saldo Inicial' and data =#" & Format(Today, "MM/dd/yyyy") & "# and operador=? and movto='0' "
        End If
        Try

            cmd = New OleDb.OleDbCommand(Sql, Conexao)
            AdicionarParametros(cmd, CStr(CódigoOperador))
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Erro Durante Fechamento de caixa: " & ex.Message.ToString, MsgBoxStyle.Critical, "Garmevio")
        End Try

        Dim Print As New Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer
        Print.DocumentName = "Fechamento de Caixa -" & Empresa.Fantasia & "-" & Format(Date.Today, "dd/MM/yyyy").Replace("/", "-") & "-" & TimeOfDay.ToShortTimeString.Replace(":", "")
        Print.FontName = "Courier New"
        Print.FontBold = True
        Print.Print(Empresa.Fantasia)
        Print.Print("------------------------------------------")
        Print.Print()
        Print.Print("Fechamento de Caixa")
        Print.Print("Data: " & Today & " - " & TimeOfDay)
        Print.Print("Operador  : " & NomeOperador)
        ' Prints the box text as it stands, without the FormatNumber used on the opening slip.
        Print.Print("Valor     : " & txtSaldoinicial.Text)
        Print.Print()
        Print.Print("------------------------------------------")
        Print.Print()
        Print.EndDoc()

        MsgBox("Operação concluída.", MsgBoxStyle.Information)
        log(Now & " Fechamento, Saldo: " & txtSaldoinicial.Text, App_Path() & "LOGPDV.dat")
        ' Clearing the flag makes the next showing of the form default to the opening path.
        WS_Opção = ""
        Conexao.Close()

    End Sub

    ''' <summary>
    ''' Loads the company for the slips. For a closing, it pre-fills the amount as today's cash in
    ''' minus today's debits.
    ''' </summary>
    Private Sub FrmAberturaDeCaixa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Empresa = Oempresa.ConsultarEmpresaPorCódigo(CódigoDaEmpresa)

        If WS_Opção = "Fechamento" Then
            If ModuloGeral.TipoBcoDados = "SQL" Then
                ' Cash in is every 'Saldo Inicial' row plus any Recebimento containing "Dinheiro"
                ' for today. The sum is not filtered by operator.
                MySql = "select sum(valor) as soma from caixa where data ='" & PdvModulo.ConverteDataSQL(Today) & "' and (recebimento ='Saldo Inicial' or recebimento like '%Dinheiro%')"
            Else
                MySql = "select sum(valor) as soma from caixa where data =#" & Format(Today, "MM/dd/yyyy") & "# and (recebimento ='Saldo Inicial' or recebimento like '%Dinheiro%')"
            End If

            Try
                Conexao = New OleDbConnection(ConnectionString)

                If Conexao.State = ConnectionState.Closed Then Conexao.Open()
                cmd = New OleDb.OleDbCommand(MySql, Conexao)
                ' CloseConnection makes closing the reader close Conexao too, which is why the
                ' next query opens a new connection.
                MyDrVerificar = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                If MyDrVerificar.HasRows Then
                    If MyDrVerificar.Read Then
                        If IsDBNull(MyDrVerificar("soma")) Then
                            ' A NULL sum means no matching rows today, so the box starts at 0.
                            txtSaldoinicial.Text = 0
                        Else
                            txtSaldoinicial.Text = FormatNumber(MyDrVerificar("soma"), 2)
                        End If
                    Else
                        txtSaldoinicial.Text = 0

                    End If
                Else
                    txtSaldoinicial.Text = 0

                End If
                MyDrVerificar.Close()
            Catch ex As Exception
                MsgBox(Err.Description)
            End Try
            'pega valor das retiradas
            If ModuloGeral.TipoBcoDados = "SQL" Then
                ' All of today's debits are subtracted, including any earlier 'D' closing rows
                ' written by Fechamento.
                MySql = "select sum(valor) as soma from caixa where data ='" & PdvModulo.ConverteDataSQL(Today) & "' and dc='D'"
            Else
                MySql = "select sum(valor) as soma from caixa where data =#" & Format(Today, "MM/dd/yyyy") & "# and dc='D'"
            End If
            Try
                Conexao = New OleDbConnection(ConnectionString)
                If Conexao.State = ConnectionState.Closed Then Conexao.Open()
                cmd = New OleDb.OleDbCommand(MySql, Conexao)
                MyDrVerificar = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                If MyDrVerificar.HasRows Then
                    If MyDrVerificar.Read Then
                        If IsDBNull(MyDrVerificar("soma")) Then
                            txtSaldoinicial.Text = FormatNumber(txtSaldoinicial.Text, 2)
                        Else
                            ' Subtracts from the formatted text through implicit conversion. For
                            ' example, opening 100 plus cash sales 350 gives 450,00, and debits of
                            ' 120 leave 330,00.
                            txtSaldoinicial.Text = FormatNumber(txtSaldoinicial.Text - MyDrVerificar("soma"), 2)
                        End If
                    End If
                End If
                MyDrVerificar.Close()
            Catch ex As Exception
                MsgBox(Err.Description)

            End Try
        End If
    End Sub
End Class
End Namespace
