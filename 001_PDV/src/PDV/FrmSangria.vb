Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Security

Namespace Pdv
''' <summary>
''' The form records a sangria entry in the Caixa table after checking the day's cash balance, then
''' prints a slip. The slip goes either through a command file for an external printing process or
''' straight to a printer. SangriaGravada carries the outcome of the insert from SaldoInicial back
''' to Button1_Click.
''' </summary>
Public Class FrmSangria
    Public oEmpresa As New Pdv.BLL.Empresa
    ''' <summary>
    ''' Filled on Load from oEmpresa. Its Fantasia value heads the printed slip and names the print
    ''' document.
    ''' </summary>
    Public Empresa As New Pdv.Model.Empresa
    ''' <summary>
    ''' Reset to False at the start of SaldoInicial and set True only after ExecuteNonQuery
    ''' succeeds. Button1_Click stops on False, so nothing is printed for a failed insert.
    ''' </summary>
    Private SangriaGravada As Boolean
    ''' <summary>
    ''' Escape clears ValidaSenha and closes the form. Enter runs the same path as clicking Button1.
    ''' </summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtSaldoInicial.KeyDown
        If e.KeyCode = Keys.Escape Then
            ValidaSenha = False
            Me.Close()
        End If
        If e.KeyCode = Keys.Enter Then Button1.PerformClick()
    End Sub
    ''' <summary>
    ''' Computes the next lançamento number as the table's maximum plus one, or 1 when the table is
    ''' empty and max returns NULL. For example, a maximum of 41 gives 42. The number is written
    ''' only on the SQL path when the ini key is S; otherwise the column is left out of the insert.
    ''' </summary>
    Private Sub SaldoInicial()
        Dim MyxRST As Integer
        SangriaGravada = False
        CaixaModulo.log(Now & " Inserindo sangria ", App_Path() & "LOGPDV.dat")
        Conexao = New OleDbConnection(ConnectionString)
        If Conexao.State = ConnectionState.Closed Then Conexao.Open()
        MySql = "select max(Lançamento) as CodigoMax from Caixa "
        Try
            cmd = New OleDbCommand(MySql, Conexao)
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.HasRows = True Then
                If MyDR.Read() Then
                    If IsDBNull(MyDR("CodigoMax")) Then
                        MyxRST = 1
                    Else
                        MyxRST = MyDR("CodigoMax") + 1
                    End If
                Else
                    MyxRST = 1
                End If
            Else
                MyxRST = 1
            End If
        Catch ex As Exception
            ' On a read failure the connection is closed and no row is inserted, so SangriaGravada
            ' stays False.
            MsgBox("Erro Durante Leitura da Tabela: " + Err.Description & "", MsgBoxStyle.Critical)
            Conexao.Close()
            Exit Sub
        End Try
        ' A blank amount becomes 0 so the value literal in the insert is never empty.
        If txtSaldoInicial.Text = "" Then txtSaldoInicial.Text = 0
        ' The SQL branch converts dates with ConverteDataSQL and turns the decimal comma into a
        ' point, so "150,50" is stored as "150.50". The other branch writes the short date and the
        ' amount text as typed.
        If TipoBcoDados = "SQL" Then
            ' Only when the atualizarlancamentocaixa setting reads S is the computed MyxRST
            ' written into lançamento.
            If Fu_le_Meuini("pdv", "atualizarlancamentocaixa", 3).Trim.ToUpper = "S" Then
                Sql = " INSERT INTO Caixa( Data, DC, Recebimento, Valor,documento,banco,agência,vencto,pedidos,movto,valorrecebido,operador,obs,lançamento)"
                Sql = Sql & " values ('" & ConverteDataSQL(txtData.Value) & "' ,'D', ?,'" & txtSaldoInicial.Text.Replace(",", ".") & "','0',' ',' ','" & ConverteDataSQL(Today.ToShortDateString) & "',' ',' ','" & txtSaldoInicial.Text.Replace(",", ".") & "','" & CódigoOperador & "',?," & MyxRST & " )"
            Else
                Sql = " INSERT INTO Caixa( Data, DC, Recebimento, Valor,documento,banco,agência,vencto,pedidos,movto,valorrecebido,operador,obs)"
                Sql = Sql & " values ('" & ConverteDataSQL(txtData.Value) & "' ,'D', ?,'" & txtSaldoInicial.Text.Replace(",", ".") & "','0',' ',' ','" & ConverteDataSQL(Today.ToShortDateString) & "',' ',' ','" & txtSaldoInicial.Text.Replace(",", ".") & "','" & CódigoOperador & "',?)"
            End If
        Else
            Sql = " INSERT INTO Caixa( Data, DC, Recebimento, Valor,documento,banco,agência,vencto,pedidos,movto,valorrecebido,operador,obs)"
            Sql = Sql & " values ('" & FormatDateTime(txtData.Value, DateFormat.ShortDate) & "' ,'D', ?,'" & txtSaldoInicial.Text & "','0',' ',' ','" & FormatDateTime(Today, DateFormat.ShortDate) & "',' ',' ','" & txtSaldoInicial.Text & "','" & CódigoOperador & "',?)"
        End If
        Try
            cmd = New OleDbCommand(Sql, Conexao)
            ' OleDb binds ? placeholders by position, so Recebimento must be added before obs.
            ' Recebimento gets "Sangria " plus the description, which is what the '%SANGRIA%' sum
            ' in Button1_Click later matches.
            cmd.Parameters.AddWithValue("@Recebimento", "Sangria " & txtDescrição.Text.Trim)
            cmd.Parameters.AddWithValue("@obs", txtDescrição.Text.Trim)
            cmd.ExecuteNonQuery()
            SangriaGravada = True
            MsgBox("Operação concluída.", vbInformation)
            CaixaModulo.log(Now & " Sangria : " & txtSaldoInicial.Text, App_Path() & "LOGPDV.dat")
        Catch ex As Exception
            MsgBox("Erro Durante gravação da sangria: " & ex.Message.ToString, MsgBoxStyle.Critical, "Garmevio")
        End Try
        Conexao.Close()
    End Sub

    Private Sub TextBox1_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSaldoInicial.TextChanged
    End Sub

    Private Sub FrmSangria_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Empresa = oEmpresa.ConsultarEmpresaPorCódigo(CódigoDaEmpresa) ' the slip's header
        txtDescrição.Focus()
    End Sub
    ''' <summary>
    ''' Accepts only digits, control keys, comma and period; any other key is swallowed by setting
    ''' Handled.
    ''' </summary>
    Private Sub txtSaldoinicial_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtSaldoInicial.KeyPress
        SoNumeros(Asc(e.KeyChar))
        If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> ","c AndAlso e.KeyChar <> "."c Then e.Handled = True
    End Sub

    Private Sub txtDescrição_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtDescrição.TextChanged
    End Sub
    ''' <summary>
    ''' Enter moves on to the amount field; txtDescrição_KeyPress does the same for character 13.
    ''' </summary>
    Private Sub txtDescrição_KeyDown(sender As Object, e As KeyEventArgs) Handles txtDescrição.KeyDown
        If e.KeyCode = Keys.Enter Then
            txtSaldoInicial.Focus()
        End If
    End Sub

    Private Sub txtData_TextChanged(sender As System.Object, e As System.EventArgs)

    End Sub
    Private Sub txtData_KeyDown(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then txtDescrição.Focus()
    End Sub
    ''' <summary>
    ''' Validates the amount and then derives the available cash for the date in txtData (its first
    ''' 10 characters). Available cash is the DINHEIRO entries plus the SALDO entries minus the
    ''' SANGRIA entries. For example, 500 + 100 − 200 gives 400, so a request for 450 is refused.
    ''' Only after confirmation does it insert, print and close.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim Resp As Integer
        Dim SaldoCaixa As Decimal
        If Conexao.State = ConnectionState.Closed Then Conexao.Open()
        ' The comparison with 0 relies on VB converting the text to a number.
        If txtSaldoInicial.Text = "" OrElse txtSaldoInicial.Text = 0 Then
            MsgBox("Informar valor para Sangria", vbInformation)
            Exit Sub
        End If
        ' Strips period thousand separators, so "1.250,00" becomes "1250,00" before the balance
        ' comparison and the insert.
        txtSaldoInicial.Text = txtSaldoInicial.Text.Replace(".", "")

        'Verificando se existe saldo para sangria 
        SaldoCaixa = 0
        If TipoBcoDados = "SQL" Then
            MySql = " select sum(valor) as saldo from caixa where upper(recebimento) like '%DINHEIRO%' and  data ='" & Mid(txtData.Value, 1, 10) & "'"
        Else
            ' The non-SQL branch wraps the date converted by ConverteData in # delimiters.
            MySql = " select sum(valor) as saldo from caixa where ucase(recebimento) like '%DINHEIRO%' and  data =#" & ConverteData(Mid(txtData.Value, 1, 10)) & "#"
        End If
        Try
            cmd = New OleDbCommand(MySql, Conexao)
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.HasRows = True Then
                If MyDR.Read() Then
                    If IsDBNull(MyDR("saldo")) Then
                        SaldoCaixa = 0
                    Else
                        SaldoCaixa = MyDR("saldo")
                    End If
                Else
                    SaldoCaixa = 0
                End If
            Else
                SaldoCaixa = 0
            End If
            ' Closing the reader also closes the connection because of CloseConnection, which is
            ' why the next two queries reopen it first.
            MyDR.Close()
        Catch ex As Exception
            ' A failure here or in the SALDO query only shows a message, and the check continues
            ' with the total gathered so far. Only a failure in the SANGRIA query aborts.
            MsgBox("Erro Durante Leitura da Tabela: " + Err.Description & "", MsgBoxStyle.Critical)
        End Try
        'Incluindo valor de saldo de caixa caso exista 
        If TipoBcoDados = "SQL" Then
            MySql = " select sum(valor) as saldo from caixa where upper(recebimento) like '%SALDO%'  and  data ='" & Mid(txtData.Value, 1, 10) & "'"
        Else
            MySql = " select sum(valor) as saldo from caixa where ucase(recebimento) like '%SALDO%'  and  data =#" & ConverteData(Mid(txtData.Value, 1, 10)) & "#"
        End If
        Try
            If Conexao.State = ConnectionState.Closed Then Conexao.Open()
            cmd = New OleDbCommand(MySql, Conexao)
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.HasRows = True Then
                If MyDR.Read() Then
                    If Not IsDBNull(MyDR("saldo")) Then
                        SaldoCaixa = SaldoCaixa + MyDR("saldo")
                    End If
                End If
            End If
            MyDR.Close()
        Catch ex As Exception
            MsgBox("Erro Durante Leitura da Tabela: " + Err.Description & "", MsgBoxStyle.Critical)
        End Try
        'Descontando as Sangrias lançadas no caixa do dia
        If TipoBcoDados = "SQL" Then
            MySql = " select sum(valor) as saldo from caixa where upper(recebimento) like '%SANGRIA%'  and  data ='" & Mid(txtData.Value, 1, 10) & "'"
        Else
            MySql = " select sum(valor) as saldo from caixa where ucase(recebimento) like '%SANGRIA%'  and  data =#" & ConverteData(Mid(txtData.Value, 1, 10)) & "#"
        End If
        Try
            If Conexao.State = ConnectionState.Closed Then Conexao.Open()
            cmd = New OleDbCommand(MySql, Conexao)
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.HasRows = True Then
                If MyDR.Read() Then
                    If Not IsDBNull(MyDR("saldo")) Then
                        SaldoCaixa = SaldoCaixa - MyDR("saldo")
                    End If
                End If
            End If
            MyDR.Close()
        Catch ex As Exception
            MsgBox("Erro Durante Leitura da Tabela: " + Err.Description & "", MsgBoxStyle.Critical)
            Exit Sub
        End Try
        ' The Decimal comparison converts the amount text to a number.
        If SaldoCaixa < txtSaldoInicial.Text Then
            MsgBox("Saldo de caixa: " & FormatNumber(SaldoCaixa, 2) & " é insuficiente para Sangria de " & txtSaldoInicial.Text, MsgBoxStyle.Critical)
            Exit Sub
        End If
        Resp = MsgBox("Confirma inclusão da Sangria ?", vbQuestion + vbYesNo)
        If Resp = vbNo Then Exit Sub
        ' Uppercases the description and shortens DINHEIRO to DINH. As a result, this entry's
        ' Recebimento never matches the '%DINHEIRO%' sum in later balance checks; it is counted
        ' only through '%SANGRIA%'.
        txtDescrição.Text = txtDescrição.Text.ToUpper.Replace("DINHEIRO", "DINH.")
        SaldoInicial()
        ' SangriaGravada is the only signal from SaldoInicial; when the insert failed, the form
        ' stays open and nothing is printed.
        If Not SangriaGravada Then Exit Sub
        Caixa.VerificarAberturaCaixa()
        If txtSaldoInicial.Text > 0 Then
            ' When the ImprimirECFACBR setting is S, the command goes through files: PathSaiNfe is
            ' cleared, the command line is written to PathEntNfe, and the code waits for a
            ' response file to appear.
            If Trim(Fu_le_Meuini("PDV", "ImprimirECFACBR", 10)) = "S" Then
                ' ws_ok starts False, so the error message appears unless it becomes True while
                ' LerLog reads the response.
                ws_ok = False
                ws_função = "Status"
                LimparLog.logEvento(PathSaiNfe)
                ' The amount is formatted with two decimals, then periods are removed and the
                ' comma becomes a point. Under comma-decimal formatting, 1250 becomes "1.250,00"
                ' and then "1250.00".
                MeuLog.log("ECF.Sangria(" & FormatNumber(txtSaldoInicial.Text, 2).Replace(".", "").Replace(",", ".") & "," & txtDescrição.Text.Trim & ")", PathEntNfe)
                Contador = 0
                Do While Dir(PathSaiNfe) = ""
                    System.Threading.Thread.Sleep(1000)
                    Contador = Contador + 1
                    ' Polls once a second and gives up after 101 waits, about 101 seconds, whether
                    ' or not the response file appeared.
                    If Contador > 100 Then Exit Do
                Loop
                LerLog.log(ws_nota, PathSaiNfe)
                If Not ws_ok Then
                    MsgBox("erro na impressão do suprimento.", MsgBoxStyle.Critical)
                End If
                ' Clears the response file again so the next command's wait does not find this
                ' one's answer.
                LimparLog.logEvento(PathSaiNfe)
            Else
                ImprimirSangria()
                ' A second copy is printed when Imprimir2viaSangria is S.
                If Fu_le_Meuini("PDV", "Imprimir2viaSangria", 3).Trim.ToUpper = "S" Then ImprimirSangria()
            End If
            ' The fields are reset, but the form closes right after in every case that reaches
            ' this point.
            txtDescrição.Text = ""
            txtSaldoInicial.Text = 0
            txtDescrição.Focus()
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Prints the slip through the VB6-compatible Printer in bold Courier New, with Fantasia, the
    ''' current date and time, the description and the amount to two decimals. EndDoc sends the
    ''' page. It reads the text boxes at call time, so it must run before Button1_Click clears them.
    ''' </summary>
    Sub ImprimirSangria()
        Dim Oprint As New Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer
        'Imprime
        Oprint.DocumentName = "Sangria -" & Empresa.Fantasia & "-" & Today
        Oprint.FontName = "Courier New"
        Oprint.FontBold = True
        Oprint.Print(Empresa.Fantasia)
        Oprint.Print("------------------------------------------")
        Oprint.Print()
        Oprint.Print("Sangria")
        Oprint.Print("Data: " & Today & " - " & TimeOfDay)
        Oprint.Print("Descrição : " & txtDescrição.Text)
        Oprint.Print("Valor     : " & FormatNumber(txtSaldoInicial.Text, 2))
        Oprint.Print()
        Oprint.Print("------------------------------------------")
        Oprint.Print()
        Oprint.EndDoc()
    End Sub
    ''' <summary>
    ''' Closes without recording anything and clears ValidaSenha, the same as Escape.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ValidaSenha = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears both inputs and returns focus to the description so a new entry can be typed.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        txtDescrição.Text = ""
        txtSaldoInicial.Text = ""
        txtDescrição.Focus()
    End Sub

    Private Sub txtDescrição_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDescrição.KeyPress
        If e.KeyChar = Convert.ToChar(13) Then
            txtSaldoInicial.Focus()
        End If
    End Sub

    Private Sub FrmSangria_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Dim wkChar As Short = Asc(e.KeyChar)
        If wkChar >= CType(Keys.D0, Short) AndAlso wkChar <= CType(Keys.D9, Short) Then
        ElseIf wkChar = CType(Keys.Back, Short) Then
        End If
    End Sub
    Private Sub FrmSangria_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

    End Sub
End Class
End Namespace
