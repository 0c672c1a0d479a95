' Runs the payment screen of the point of sale: the cashier types amounts for cash, cheque, debit
' card, credit card and other, and the form sums them into the amount received and the change
' against TxtTotal. Load zeroes the amounts, locks the derived boxes and puts focus on cash. Each
' amount box's KeyDown handler defaults empty text to 0, calls recalcularRecebimento and moves
' focus around a fixed ring, while the form's KeyDown maps Escape and function keys onto the
' buttons. The combo helpers share the class-level Conexao, cmd, MySql and mydrcombo fields, so
' only one query can be open at a time.
Imports System.Data
Imports System.Data.OleDb
Imports Pdv
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.DateAndTime
Imports BarcodeLib.Barcode
Imports System.Drawing.Text
Imports Microsoft.VisualBasic.Strings
Namespace Pdv
Partial Public Class FrmRecebimento
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Starts every amount at the text "0,00" so the CDbl calls in recalcularRecebimento have
    ''' numeric text to parse before anything is typed.
    ''' </summary>
    Private Sub FrmRecebimento_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblValorStatus.Text = ""
        TxtCheque.Text = "0,00"
        TxtCartãoDebito.Text = "0,00"
        TxtCartãoCrédito.Text = "0,00"
        TxtOutros.Text = "0,00"
        TxtRecebido.Text = "0,00"
        txtTroco.Text = "0,00"


        ' These boxes are display-only; the form code never writes to them.
        TextBox1.ReadOnly = True
        TextBox2.ReadOnly = True
        TextBox3.ReadOnly = True
        TextBox5.ReadOnly = True
        TextBox5.ReadOnly = True
        TextBox8.ReadOnly = True
        TextBox9.ReadOnly = True

        ' Received and change are only ever written by recalcularRecebimento, and the total is
        ' supplied to the form, so none of the three is typed.
        TxtRecebido.ReadOnly = True
        txtTroco.ReadOnly = True
        TxtTotal.ReadOnly = True



        Me.TxtRecebido.ReadOnly = True
        Me.txtTroco.ReadOnly = True
        ' Both sides are upper-cased, so the configured printer name matches Bematech in any
        ' letter case.
        If Fu_le_Meuini("Sistema", "ImpressoraFiscal", 10).ToUpper = "Bematech".ToUpper Then

            ' F7 reaches Button5 only through PerformClick, which does nothing on a disabled
            ' button, so this also turns off the F7 shortcut.
            Me.Button5.Enabled = False
            Me.Label5.Enabled = False


        End If
        TxtDinheiro.Focus()
    End Sub


    ''' <summary>
    ''' Replaces Conexao with a new connection, runs Sql and appends the NomeCampo value of every
    ''' row to NomeCombo; existing items are kept, so a second call adds duplicates.
    ''' </summary>
    Public Sub EncheCombo(ByVal NomeCombo As ComboBox, ByVal Sql As String, ByVal NomeCampo As String)


        Conexao = New OleDbConnection(ConnectionString)


        MySql = Sql
        cmd = New OleDbCommand(MySql, Conexao)

        Try
            If Conexao.State = ConnectionState.Closed Then
                Conexao.Open()
            End If

            ' With CloseConnection, closing the reader also closes Conexao.
            mydrcombo = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            ' The first Read is separate so SelectedIndex is set to 0 only when at least one row
            ' came back; with no rows the combo is left as it was.
            If mydrcombo.Read Then
                NomeCombo.Items.Add(mydrcombo.Item(NomeCampo))
                Do While mydrcombo.Read
                    NomeCombo.Items.Add(mydrcombo.Item(NomeCampo))
                Loop
                NomeCombo.SelectedIndex = 0
            End If


        Catch ex As Exception
            ' Any failure, including a NomeCampo that is not a column of the result, ends in this
            ' message and the Finally still closes the connection.
            MsgBox("Erro Durante Leitura da Tabela " & NomeCampo & ".", 16)
        Finally
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Shows the NomeCampo value of the first row in the combo text, or an empty text when the
    ''' query returns nothing. It reuses whatever Conexao already holds, such as the one EncheCombo
    ''' created; if Conexao is Nothing, the State check throws and the catch shows the message.
    ''' </summary>
    Private Sub VerificarCombos(ByVal NomeCombo As ComboBox, ByVal NomeCampo As String, ByVal ws_cod As String, ByVal NomeTabela As String, ByVal Sql As String)
        MySql = Sql
        cmd = New OleDbCommand(MySql, Conexao)

        Try
            If Conexao.State = ConnectionState.Closed Then
                Conexao.Open()
            End If

            mydrcombo = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If mydrcombo.Read Then
                NomeCombo.Text = mydrcombo.Item(NomeCampo)
            Else
                NomeCombo.Text = ""


            End If
        Catch ex As Exception
            MsgBox("Erro Durante Leitura da Tabela: " & NomeTabela & " " & Err.Description, 16)
        Finally
            ' Closing the reader also closes the connection through CloseConnection; the State
            ' check covers the case where the reader was never opened.
            If mydrcombo IsNot Nothing Then mydrcombo.Close()
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Same query pattern as VerificarCombos, but it stores the first row's value in CodVendedor,
    ''' so no match gives 0 and an error leaves the previous CodVendedor.
    ''' </summary>
    Private Sub VerificarCombosCódigo(ByVal NomeCombo As ComboBox, ByVal NomeCampo As String, ByVal ws_cod As String, ByVal NomeTabela As String, ByVal Sql As String)
        MySql = Sql
        cmd = New OleDbCommand(MySql, Conexao)

        Try
            If Conexao.State = ConnectionState.Closed Then
                Conexao.Open()
            End If

            mydrcombo = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If mydrcombo.Read Then
                CodVendedor = mydrcombo.Item(NomeCampo)
            Else
                CodVendedor = 0

            End If
        Catch ex As Exception
            MsgBox("Erro Durante Leitura da Tabela: " & NomeTabela & " " & Err.Description, 16)
        Finally
            If mydrcombo IsNot Nothing Then mydrcombo.Close()
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try

    End Sub
    Private Sub PrrencherCombo()
    End Sub

    Private Sub TxtDinheiro_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Select()
    End Sub
    Private Sub TxtDinheiro_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Enter formats the cash amount to two decimals, so a typed 12,5 becomes 12,50 in a
    ''' comma-decimal culture, before the totals are recomputed.
    ''' </summary>
    Private Sub TxtDinheiro_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            If TxtDinheiro.Text.Trim = "" Then

                TxtDinheiro.Text = 0
            End If
            Me.TxtDinheiro.Text = FormatNumber(TxtDinheiro.Text, 2)
            recalcularRecebimento()
            TxtCheque.Focus()
        End If
        ' The string converts to key code 38, the Up arrow, and 40 is the Down arrow; Up and Down
        ' recompute without reformatting the text.
        If e.KeyCode = "38" Then
            If TxtDinheiro.Text.Trim = ""
                TxtDinheiro.Text = 0
            End If

            recalcularRecebimento()
            TxtOutros.Focus()
        End If
        If e.KeyCode = "40" Then
            If TxtDinheiro.Text.Trim = ""
                TxtDinheiro.Text = 0
            End If

            recalcularRecebimento()
            TxtCheque.Focus()
        End If
    End Sub
    Private Sub TxtCheque_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Select()
    End Sub

    ''' <summary>
    ''' Part of a focus ring: Enter and Down go cash, cheque, debit, credit, other and back to cash,
    ''' and Up walks the same ring backwards.
    ''' </summary>
    Private Sub TxtCheque_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            If TxtCheque.Text.Trim = "" Then

                TxtCheque.Text = 0
            End If
            Me.TxtCheque.Text = FormatNumber(TxtCheque.Text, 2)
            recalcularRecebimento()
            TxtCartãoDebito.Focus()
        End If
        If e.KeyCode = "38" Then
            If TxtCheque.Text.Trim = ""
                TxtCheque.Text = 0
            End If
            recalcularRecebimento()
            TxtDinheiro.Focus()
        End If
        If e.KeyCode = "40" Then
            If TxtCheque.Text.Trim = ""
                TxtCheque.Text = 0
            End If

            recalcularRecebimento()
            TxtCartãoDebito.Focus()
        End If
    End Sub

    Private Sub TxtCartãoDebito_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Select()
    End Sub

    Private Sub TxtCartãoDebito_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            If TxtCartãoDebito.Text.Trim = "" Then
                TxtCartãoDebito.Text = 0
            End If
            Me.TxtCartãoDebito.Text = FormatNumber(TxtCartãoDebito.Text, 2)
            recalcularRecebimento()
            TxtCartãoCrédito.Focus()
        End If
        If e.KeyCode = "38" Then
            If TxtCartãoDebito.Text.Trim = ""
                TxtCartãoDebito.Text = 0
            End If
            recalcularRecebimento()
            TxtCheque.Focus()
        End If
        If e.KeyCode = "40" Then
            If TxtCartãoDebito.Text.Trim = ""
                TxtCartãoDebito.Text = 0
            End If

            recalcularRecebimento()
            TxtCartãoCrédito.Focus()
        End If
    End Sub
    
    Private Sub TxtCartãoCrédito_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Select()
    End Sub
    Private Sub TxtCartãoCrédito_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub TxtCartãoCrédito_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    End Sub
    ''' <summary>
    ''' Enter and Down move to TxtOutros and Up moves back to debit, matching the ring used by the
    ''' other amount boxes.
    ''' </summary>
    Private Sub TxtCartãoCrédito_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Enter Then
            If TxtCartãoCrédito.Text.Trim = "" Then

                TxtCartãoCrédito.Text = 0
            End If
            Me.TxtCartãoCrédito.Text = FormatNumber(TxtCartãoCrédito.Text, 2)
            recalcularRecebimento()
            TxtOutros.Focus()
        End If
        If e.KeyCode = "38" Then
            If TxtCartãoCrédito.Text.Trim = ""
                TxtCartãoCrédito.Text = 0
            End If
            recalcularRecebimento()
            TxtCartãoDebito.Focus()

        End If
        If e.KeyCode = "40" Then
            If TxtCartãoCrédito.Text.Trim = ""
                TxtCartãoCrédito.Text = 0
            End If

            recalcularRecebimento()

            TxtOutros.Focus()
        End If
    End Sub

    Private Sub TxtOutros_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtOutros.GotFocus
        Me.Select()
    End Sub


    ''' <summary>
    ''' From the last box, Enter and Down wrap to cash and Up goes back to credit.
    ''' </summary>
    Private Sub TxtOutros_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtOutros.KeyDown
        If e.KeyCode = Keys.Enter Then
            If TxtOutros.Text.Trim = "" Then
                TxtOutros.Text = 0
            End If
            Me.TxtOutros.Text = FormatNumber(TxtOutros.Text, 2)
            recalcularRecebimento()
            TxtDinheiro.Focus()
        End If
        If e.KeyCode = "38" Then
            If TxtOutros.Text.Trim = "" Then
                TxtOutros.Text = 0
            End If
            recalcularRecebimento()
            TxtCartãoCrédito.Focus()

        End If
        If e.KeyCode = "40" Then
            If TxtOutros.Text.Trim = "" Then
                TxtOutros.Text = 0
            End If

            recalcularRecebimento()

            TxtDinheiro.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Received is the sum of the five amounts and change is received minus total, so change is
    ''' negative while payment is short. Example: total 50,00 with cash 30,00 and credit 25,00 gives
    ''' received 55,00 and change 5,00. Any box holding non-numeric text makes CDbl throw here.
    ''' </summary>
    Private Sub recalcularRecebimento()
        TxtRecebido.Text = FormatNumber(CDbl(TxtDinheiro.Text) + CDbl(TxtCheque.Text) + CDbl(TxtCartãoDebito.Text) + CDbl(TxtCartãoCrédito.Text) + CDbl(TxtOutros.Text), 2)

        ' This parses TxtRecebido after formatting it, so the formatted text must still parse as a
        ' number in the current culture.
        txtTroco.Text = FormatNumber(CDbl(TxtRecebido.Text) - CDbl(TxtTotal.Text), 2)
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Clicks Button1 only when both texts parse and received covers the total; an exact amount
    ''' counts, and text that does not parse never clicks.
    ''' </summary>
    Public Sub RecebeAutomatico()
        Dim recebido As Double
        Dim total As Double
        If Double.TryParse(TxtRecebido.Text, recebido) AndAlso Double.TryParse(TxtTotal.Text, total) AndAlso recebido >= total Then
            Button1.PerformClick()
        End If

    End Sub

    ''' <summary>
    ''' Escape leaves the screen: when Button1 is disabled it first clicks Button4 and closes the
    ''' form, and in every case it shows FrmPrincipal and hides this form. F5, F7, F8, F9 and F12
    ''' click Button1, Button5, Button3, Button2 and Button4.
    ''' </summary>
    Private Sub FrmRecebimento_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Keys.Escape Then

            If Button1.Enabled = False Then
                Button4.PerformClick()
                Me.Close()
                TxtDinheiro.Focus()
                FrmPrincipal.Focus()
                TxtDinheiro.Focus()
            End If

            FrmPrincipal.Show()
            Me.Hide()

        End If

        If e.KeyCode = Keys.F5 Then
            Me.Button1.PerformClick()
        End If
        If e.KeyCode = Keys.F7 Then
            Me.Button5.PerformClick()
        End If
        If e.KeyCode = Keys.F8 Then
            Me.Button3.PerformClick()

        End If
        If e.KeyCode = Keys.F9 Then
            Me.Button2.PerformClick()
        End If
        If e.KeyCode = Keys.F12 Then
            Me.Button4.PerformClick()
        End If
        If e.KeyCode = Keys.F10 Then
            ' Cancelling the last fiscal receipt needs a Yes; answering No leaves before any
            ' printer call.
            If MsgBox("Confirma Cancelamento do Último Cupom Fiscal Emitido ?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
            ' This compares ImpressoraFiscal with exact case, unlike the upper-cased check in
            ' Load.
            If ImpressoraFiscal = "Bematech" Then
                ' For Bematech, cancelling is followed by a status check of the fiscal printer.
                CancelarCupom_Bematech()
                VerificaStatusECF_Bematech()

            ElseIf ImpressoraFiscal = "Sweda" Then


            End If


        End If

    End Sub


End Class
End Namespace
