Imports System.Data.OleDb

Namespace Pdv
''' <summary>
''' F11 with the database in the cloud (TipoBcoDados = "SQL"): copies the day's orders and cash
''' rows kept off-line (ConnectionStringOFF) into the main database (ConnectionString). Rows that
''' are already there are skipped, so a second run of the same day copies nothing.
''' </summary>
Public Class TransferirMovimentoOff

    Private Sub TransferirMovimentoOff_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Visible Then
            dtData.Value = Today
            txtResultado.Text = ""
        End If
    End Sub

    Private Sub cmdTransferir_Click(sender As Object, e As EventArgs) Handles cmdTransferir.Click
        If MsgBox("Confirma transferência do movimento de " & dtData.Value.ToShortDateString & " ?", vbQuestion + vbYesNo) = vbNo Then Exit Sub
        Cursor = Cursors.WaitCursor
        txtResultado.Text = ""
        ' An order is known by its number and item; a cash row by date, document, payment and value.
        Copiar("pedidos", {"número", "lançamento"}, "")
        Copiar("caixa", {"data", "documento", "recebimento", "valor"}, "lançamento")
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Copies the rows of Tabela dated dtData that have no row with the same Chave columns in the
    ''' main database. Numerador, when given, is a column numbered anew (max + 1) in the main
    ''' database.
    ''' </summary>
    Private Sub Copiar(Tabela As String, Chave() As String, Numerador As String)
        Dim Origem As New DataTable
        Dim Copiados As Integer = 0
        Dim ConexaoOFF As New OleDbConnection(ConnectionStringOFF)
        Dim ConexaoDestino As New OleDbConnection(ConnectionString)
        Try
            Dim daOFF As New OleDbDataAdapter("select * from " & Tabela & " where data = ?", ConexaoOFF)
            daOFF.SelectCommand.Parameters.AddWithValue("@data", dtData.Value.Date)
            daOFF.Fill(Origem)
            ConexaoDestino.Open()
            Dim Colunas = Origem.Columns.Cast(Of DataColumn).Where(Function(c) c.ColumnName.ToLower <> Numerador.ToLower).Select(Function(c) c.ColumnName).ToList()
            For Each Linha As DataRow In Origem.Rows
                Dim Existe As New OleDbCommand("select count(*) as Qtde from " & Tabela & " where " & String.Join(" and ", Chave.Select(Function(c) "[" & c & "] = ?")), ConexaoDestino)
                For Each c In Chave
                    Existe.Parameters.AddWithValue("@" & c, Linha(c))
                Next
                Dim Leitor = Existe.ExecuteReader()
                Leitor.Read()
                Dim Qtde As Integer = Leitor("Qtde")
                Leitor.Close()
                If Qtde > 0 Then Continue For

                Dim Nomes = Colunas.Select(Function(c) "[" & c & "]").ToList()
                Dim Marcas = Colunas.Select(Function(c) "?").ToList()
                Dim Proximo As Integer = 0
                If Numerador <> "" Then
                    Dim Maximo As New OleDbCommand("select max([" & Numerador & "]) as CodigoMax from " & Tabela, ConexaoDestino)
                    Leitor = Maximo.ExecuteReader()
                    Proximo = 1
                    If Leitor.Read AndAlso Not IsDBNull(Leitor("CodigoMax")) Then Proximo = Leitor("CodigoMax") + 1
                    Leitor.Close()
                    Nomes.Add("[" & Numerador & "]")
                    Marcas.Add("?")
                End If
                Dim Inserir As New OleDbCommand("insert into " & Tabela & " (" & String.Join(", ", Nomes) & ") values (" & String.Join(", ", Marcas) & ")", ConexaoDestino)
                For Each c In Colunas
                    Inserir.Parameters.AddWithValue("@" & c, Linha(c))
                Next
                If Numerador <> "" Then Inserir.Parameters.AddWithValue("@" & Numerador, Proximo)
                Inserir.ExecuteNonQuery()
                Copiados += 1
            Next
            txtResultado.AppendText(Tabela & ": " & Copiados & " de " & Origem.Rows.Count & " registros transferidos." & vbCrLf)
            log(Now & " Transferência off-line " & Tabela & " " & dtData.Value.ToShortDateString & ": " & Copiados, App_Path() & "LOGPDV.dat")
        Catch ex As Exception
            txtResultado.AppendText(Tabela & ": erro " & ex.Message & vbCrLf)
        Finally
            ConexaoOFF.Close()
            ConexaoDestino.Close()
        End Try
    End Sub

    Private Sub TransferirMovimentoOff_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub cmdSair_Click(sender As Object, e As EventArgs) Handles cmdSair.Click
        Me.Close()
    End Sub
End Class
End Namespace
