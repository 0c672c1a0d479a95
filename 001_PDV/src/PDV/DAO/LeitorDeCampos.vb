Imports System.Data.OleDb
Imports System.Reflection
Namespace Pdv.DAO
''' <summary>
''' Reads rows into models. PreencherModelo fills one from the row MyDR points at: each public field takes the column of the same name
''' (case and accents as the table has them, compared without case). A column that is missing or
''' null leaves the field at its default, but a null text is "".
''' </summary>
Friend Module LeitorDeCampos
    ''' <summary>
    ''' One model per row the query returns, or Nothing when there are none, never an empty list.
    ''' Values are bound to the "?" markers by position; Nothing is sent as "".
    ''' </summary>
    Friend Function ConsultarModelos(Of T As New)(ByVal Conexão As String, ByVal mysql As String, ByVal valores() As Object) As List(Of T)
        Conexao = New OleDbConnection(Conexão)
        cmd = New OleDbCommand(mysql, Conexao)
        For Each valor As Object In valores
            cmd.Parameters.AddWithValue("?", If(valor, ""))
        Next

        Try
            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.HasRows = True Then
                Dim lista As New List(Of T)
                While MyDR.Read
                    lista.Add(PreencherModelo(Of T)())
                End While
                Return lista
            Else
                Return Nothing
            End If
        Finally
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try
    End Function

    Friend Function PreencherModelo(Of T As New)() As T
        Dim Modelo As New T
        Dim Colunas As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        For i As Integer = 0 To MyDR.FieldCount - 1
            If Not Colunas.ContainsKey(MyDR.GetName(i)) Then Colunas.Add(MyDR.GetName(i), i)
        Next
        For Each Campo As FieldInfo In GetType(T).GetFields(BindingFlags.Public Or BindingFlags.Instance)
            Dim i As Integer
            If Not Colunas.TryGetValue(Campo.Name, i) Then Continue For
            Dim Valor As Object = MyDR(i)
            If IsDBNull(Valor) AndAlso Campo.FieldType Is GetType(String) Then Valor = "" ' the callers Trim the text fields
            If IsDBNull(Valor) Then Continue For
            If Campo.FieldType Is GetType(String) Then
                Campo.SetValue(Modelo, Trim(CStr(Valor)))
            ElseIf Campo.FieldType Is GetType(Date) Then
                Campo.SetValue(Modelo, CDate(Valor))
            ElseIf Campo.FieldType Is GetType(Boolean) Then
                Campo.SetValue(Modelo, CBool(Valor))
            Else
                Campo.SetValue(Modelo, Convert.ChangeType(Valor, Campo.FieldType))
            End If
        Next
        Return Modelo
    End Function
End Module
End Namespace
