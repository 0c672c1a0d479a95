Namespace Pdv
Public Class FrmVendedor

    Public OVendedores As BLL.vendedores = New BLL.vendedores
    Public Vendedores As Model.Vendedores = New Model.Vendedores

    Private Sub FrmVendedor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Sellers named inativo are left out of the list.
        carregaListBox(ListBoxVendedor, "Select nome from vendedores where nome <>'inativo' ")

    End Sub
    ''' <summary>
    ''' Clears lst and adds one line per row of query, with its columns joined by tabs. A
    ''' single-column query yields plain names, which Enter then looks up by that text.
    ''' </summary>
    Private Sub carregaListBox(ByVal lst As ListBox, ByVal query As String)
        lst.Items.Clear()
        ' Each call puts a new connection in Conexao and closes it after the rows are read.
        Conexao = New OleDb.OleDbConnection(ConnectionString)
        If Conexao.State = ConnectionState.Closed Then Conexao.Open()

        Dim dt As OleDb.OleDbCommand = New OleDb.OleDbCommand(query, Conexao)
        Dim le As OleDb.OleDbDataReader = dt.ExecuteReader()

        While le.Read()
            Dim linha As String = le.Item(0).ToString()
            For i As Integer = 1 To le.FieldCount - 1
                linha = linha & vbTab & le.Item(i).ToString()
            Next
            lst.Items.Add(linha)
        End While
        Conexao.Close()
    End Sub

    Private Sub ListBoxVendedor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBoxVendedor.SelectedIndexChanged

    End Sub

    Private Sub ListBoxVendedor_KeyDown(sender As Object, e As KeyEventArgs) Handles ListBoxVendedor.KeyDown
        ' 13 is Enter. The form closes only when the name lookup returns a seller, whose Código
        ' goes to CodVendedor.
        If e.KeyCode = 13 Then
            Vendedores = OVendedores.ConsultarvendedorPornome(ListBoxVendedor.SelectedItem)
            If Vendedores Is Nothing Then
                MsgBox("Vendedor não selecionado, selecione vendedor e tecle ENTER.", vbCritical)
                Return
            End If
            CodVendedor = Vendedores.Código
            Me.Close()
        End If

        ' 27 is Escape. CodVendedor becomes 0, so no seller counts as chosen.
        If e.KeyCode = 27 Then

            CodVendedor = 0
            Me.Close()

        End If
    End Sub

    Private Sub ListBoxVendedor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ListBoxVendedor.KeyPress

    End Sub
End Class
End Namespace
