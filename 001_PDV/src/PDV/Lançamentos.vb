Imports System.Data.OleDb

Namespace Pdv
''' <summary>
''' Cash entries of the day (F8 on a CAIXA terminal): an Entrada is a credit row and a Saída a
''' debit row in caixa, with no order. The grid lists the rows of the date and the balance.
''' </summary>
Public Class Lançamentos

    ''' <summary>
    ''' Setting dtData fires its ValueChanged only when the date changes, so the explicit
    ''' ExibirLançamentos call covers a date already set to today.
    ''' </summary>
    Private Sub Lançamentos_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Not Visible Then Exit Sub
        dtData.Value = Today
        cboTipo.SelectedIndex = 0
        txtDescrição.Text = ""
        txtValor.Text = ""
        ExibirLançamentos()
        txtDescrição.Select()
    End Sub

    Private Sub dtData_ValueChanged(sender As Object, e As EventArgs) Handles dtData.ValueChanged
        ExibirLançamentos()
    End Sub

    Private Sub ExibirLançamentos()
        Dim Saldo As Decimal = 0
        Try
            Conexao = New OleDbConnection(ConnectionString)
            ' Every caixa row of that date is listed, order payments included, not only the manual
            ' entries.
            da = New OleDbDataAdapter("select lançamento, DC, Recebimento, Valor, documento, obs from caixa where data = ? order by lançamento", Conexao)
            da.SelectCommand.Parameters.AddWithValue("@data", dtData.Value.Date)
            dt = New DataTable
            da.Fill(dt)
            DataGridViewLançamentos.DataSource = dt
            For Each Linha As DataRow In dt.Rows
                ' Rows with a null Valor are shown but left out of the balance.
                If IsDBNull(Linha("Valor")) Then Continue For
                ' Prefixing "" turns a null DC into "". Any DC other than "D" counts as a credit,
                ' so C 100 and D 30 give a balance of 70.
                If "" & Linha("DC") = "D" Then Saldo -= Linha("Valor") Else Saldo += Linha("Valor")
            Next
        Catch ex As Exception
            MsgBox("Erro Durante a Leitura da Tabela Caixa: " & ex.Message, MsgBoxStyle.Critical)
        Finally
            Conexao.Close()
        End Try
        ' After a read error the label still shows whatever was summed before the failure, or 0.
        lblSaldo.Text = "Saldo do dia R$ " & FormatNumber(Saldo, 2)
    End Sub

    Private Sub cmdGravar_Click(sender As Object, e As EventArgs) Handles cmdGravar.Click
        Dim Valor As Decimal
        If txtDescrição.Text.Trim = "" Then
            MsgBox("Preencher a descrição do lançamento.", MsgBoxStyle.Critical)
            txtDescrição.Select()
            Exit Sub
        End If
        ' Decimal.TryParse follows the current culture's decimal separator. Zero and negative
        ' values are refused, since the direction comes from cboTipo.
        If Not Decimal.TryParse(txtValor.Text, Valor) OrElse Valor <= 0 Then
            MsgBox("Valor inválido.", MsgBoxStyle.Critical)
            txtValor.Select()
            Exit Sub
        End If
        Try
            Conexao = New OleDbConnection(ConnectionString)
            Conexao.Open()
            ' The next lançamento is the table maximum plus one, or 1 on an empty table. For
            ' example, a maximum of 57 gives 58.
            cmd = New OleDbCommand("select max(lançamento) as CodigoMax from caixa", Conexao)
            MyDR = cmd.ExecuteReader()
            Dim Lanc As Integer = 1
            If MyDR.Read AndAlso Not IsDBNull(MyDR("CodigoMax")) Then Lanc = MyDR("CodigoMax") + 1
            MyDR.Close()
            Sql = "INSERT INTO Caixa(lançamento, Data, DC, Recebimento, Valor, documento, banco, agência, vencto, pedidos, movto, valorrecebido, operador, obs)"
            ' documento '0' and a blank pedidos mark a row tied to no order.
            Sql = Sql & " values (?, ?, ?, ?, ?, '0', ' ', ' ', ?, ' ', ' ', ?, ?, ?)"
            cmd = New OleDbCommand(Sql, Conexao)
            cmd.Parameters.AddWithValue("@lancamento", Lanc)
            cmd.Parameters.AddWithValue("@data", dtData.Value.Date)
            ' Index 1 writes a debit "D", and any other index writes a credit "C".
            cmd.Parameters.AddWithValue("@dc", If(cboTipo.SelectedIndex = 1, "D", "C"))
            cmd.Parameters.AddWithValue("@recebimento", txtDescrição.Text.Trim)
            cmd.Parameters.AddWithValue("@valor", Valor)
            cmd.Parameters.AddWithValue("@vencto", dtData.Value.Date)
            ' No change is involved, so the amount handed over equals Valor.
            cmd.Parameters.AddWithValue("@valorrecebido", Valor)
            cmd.Parameters.AddWithValue("@operador", CStr(CódigoOperador))
            cmd.Parameters.AddWithValue("@obs", cboTipo.Text)
            cmd.ExecuteNonQuery()
            log(Now & " Lançamento " & cboTipo.Text & " : " & txtDescrição.Text.Trim & " " & FormatNumber(Valor, 2), App_Path() & "LOGPDV.dat")
        Catch ex As Exception
            MsgBox("Erro Durante gravação do lançamento: " & ex.Message, MsgBoxStyle.Critical)
        Finally
            Conexao.Close()
        End Try
        ' The boxes are cleared and the list reloaded even when the insert failed.
        txtDescrição.Text = ""
        txtValor.Text = ""
        ExibirLançamentos()
        txtDescrição.Select()
    End Sub

    Private Sub Lançamentos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub cmdSair_Click(sender As Object, e As EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub
End Class
End Namespace
