' Stands in for System.Data.OleDb (the Jet 4.0 and SQL-Server OLE DB providers): each database is a SQLite file read through Mono.Data.Sqlite.
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    Public NotInheritable Class OleDbConnection
        Implements IDisposable

        Friend Db As SqliteConnection
        Friend SqlServer As Boolean
        Friend ReadOnly Leitores As New List(Of OleDbDataReader)

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString As String

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Db Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public ReadOnly Property DataSource As String
            Get
                Return OleDbBanco.Arquivo(ConnectionString, Nothing)
            End Get
        End Property

        Public Sub Open()
            If Db IsNot Nothing Then Throw New InvalidOperationException("The connection was not closed. The connection's current state is open.")
            Db = OleDbBanco.Abrir(ConnectionString, SqlServer)
        End Sub

        Public Sub Close()
            For Each r In Leitores.ToArray()
                r.Close()
            Next
            If Db IsNot Nothing Then
                Db.Close()
                Db = Nothing
            End If
        End Sub

        Public Function BeginTransaction() As OleDbTransaction
            If Db Is Nothing Then Throw New InvalidOperationException("BeginTransaction requires an open and available Connection.")
            Return New OleDbTransaction(Me, Db.BeginTransaction())
        End Function

        Public Function CreateCommand() As OleDbCommand
            Return New OleDbCommand(Nothing, Me)
        End Function

        ' OleDbSchemaGuid.Columns with the restrictions {catalog, schema, table, column}: one row per column.
        Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
            If Db Is Nothing Then Throw New InvalidOperationException("The connection is closed.")
            Dim tabela As Object = If(restrictions IsNot Nothing AndAlso restrictions.Length > 2, restrictions(2), Nothing)
            Dim coluna As Object = If(restrictions IsNot Nothing AndAlso restrictions.Length > 3, restrictions(3), Nothing)
            ' Any schema GUID other than Tables gets the Columns layout, and the catalog and
            ' schema restrictions are ignored. The real provider answers many more schema GUIDs,
            ' returns more columns, and gives DATA_TYPE as a numeric OLE DB type code rather than
            ' a string.
            Dim dt As New DataTable(If(schema = OleDbSchemaGuid.Tables, "Tables", "Columns"))
            For Each c In {"TABLE_CATALOG", "TABLE_SCHEMA", "TABLE_NAME", If(schema = OleDbSchemaGuid.Tables, "TABLE_TYPE", "COLUMN_NAME")}
                dt.Columns.Add(c, GetType(String))
            Next
            If schema = OleDbSchemaGuid.Columns Then
                dt.Columns.Add("ORDINAL_POSITION", GetType(Long))
                dt.Columns.Add("DATA_TYPE", GetType(String))
            End If
            For Each t In OleDbBanco.Tabelas(Db)
                If tabela IsNot Nothing AndAlso Not String.Equals(t, CStr(tabela), StringComparison.OrdinalIgnoreCase) Then Continue For
                If schema = OleDbSchemaGuid.Tables Then
                    dt.Rows.Add(Nothing, Nothing, t, "TABLE")
                Else
                    Dim i As Long = 0
                    For Each c In OleDbBanco.Colunas(Db, t)
                        i += 1
                        If coluna Is Nothing OrElse String.Equals(c.Key, CStr(coluna), StringComparison.OrdinalIgnoreCase) Then dt.Rows.Add(Nothing, Nothing, t, c.Key, i, c.Value)
                    Next
                End If
            Next
            Return dt
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public NotInheritable Class OleDbTransaction
        Implements IDisposable
        Friend ReadOnly Tx As SqliteTransaction

        Friend Sub New(con As OleDbConnection, tx As SqliteTransaction)
            Connection = con
            Me.Tx = tx
        End Sub

        Public ReadOnly Property Connection As OleDbConnection

        Public Sub Commit()
            Tx.Commit()
        End Sub

        Public Sub Rollback()
            Tx.Rollback()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Tx.Dispose()
        End Sub
    End Class

    Public NotInheritable Class OleDbParameter
        Public Sub New(name As String, value As Object)
            ParameterName = name
            Me.Value = value
        End Sub
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    ' Jet binds by position: each ? takes the next parameter, whatever its name.
    Public NotInheritable Class OleDbParameterCollection
        Inherits ObjectModel.Collection(Of OleDbParameter)

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            Dim p As New OleDbParameter(parameterName, value)
            Add(p)
            Return p
        End Function
    End Class

    Public NotInheritable Class OleDbCommand
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String)
            CommandText = cmdText
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Sub New(cmdText As String, connection As OleDbConnection, transaction As OleDbTransaction)
            Me.New(cmdText, connection)
            Me.Transaction = transaction
        End Sub

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public Property Transaction As OleDbTransaction
        ''' <summary>
        ''' CommandTimeout and CommandType are stored but never read, so no timeout is applied and
        ''' every command runs as plain text. The real OleDbCommand passes both to the provider.
        ''' </summary>
        Public Property CommandTimeout As Integer = 30
        Public Property CommandType As CommandType = CommandType.Text
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Private Function Preparar(operacao As String) As SqliteCommand
            If Connection Is Nothing OrElse Connection.Db Is Nothing Then
                Throw New InvalidOperationException(operacao & " requires an open and available Connection. The connection's current state is closed.")
            End If
            Dim comparacoes As New List(Of Boolean)
            Dim c = Connection.Db.CreateCommand()
            c.CommandText = OleDbJet.Traduzir(CommandText, Connection.SqlServer, comparacoes)
            If Transaction IsNot Nothing Then c.Transaction = Transaction.Tx
            If Parameters.Count < comparacoes.Count Then Throw New OleDbException("No value given for one or more required parameters.", Nothing)
            For i = 0 To comparacoes.Count - 1
                c.Parameters.Add(New SqliteParameter With {.Value = OleDbJet.Valor(Parameters(i).Value, comparacoes(i))})
            Next
            Return c
        End Function

        Public Function ExecuteNonQuery() As Integer
            Dim c = Preparar("ExecuteNonQuery")
            Try
                Dim n = c.ExecuteNonQuery()
                Dim m = Text.RegularExpressions.Regex.Match(c.CommandText, "^\s*alter\s+table\s+\[?([^\s\]]+)", Text.RegularExpressions.RegexOptions.IgnoreCase)
                If m.Success Then OleDbBanco.Gatilhos(Connection.Db, m.Groups(1).Value)
                Return n
            Catch ex As SqliteException
                Throw New OleDbException(ex.Message, ex)
            Finally
                c.Dispose()
            End Try
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Function ExecuteReader(behavior As CommandBehavior) As OleDbDataReader
            Dim c = Preparar("ExecuteReader")
            Try
                ' Only CloseConnection is honoured. Other flags such as SchemaOnly or SingleRow
                ' are ignored, while the real provider applies them; with SchemaOnly it returns no
                ' rows.
                Return New OleDbDataReader(c, Connection, (behavior And CommandBehavior.CloseConnection) <> 0)
            Catch ex As SqliteException
                c.Dispose()
                Throw New OleDbException(ex.Message, ex)
            End Try
        End Function

        Public Function ExecuteScalar() As Object
            Using r = ExecuteReader()
                Return If(r.Read() AndAlso r.FieldCount > 0, r.GetValue(0), Nothing)
            End Using
        End Function

        ''' <summary>
        ''' Does nothing here, because the SqliteCommand is disposed where it runs: in the Finally
        ''' block of ExecuteNonQuery and in the reader's Using block. The real OleDbCommand.Dispose
        ''' releases its provider command.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ' Reads every row when it is made and ends the statement at once: Jet lets another connection
    ' write while a reader is open, SQLite would answer "database is locked".
    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly con As OleDbConnection
        Private ReadOnly fecharConexao As Boolean
        Private ReadOnly nomes, nomesTipo As String()
        Private ReadOnly tipos As Type()
        Private ReadOnly esquema As DataTable
        Private ReadOnly linhas As New List(Of Object())
        Private ReadOnly afetados As Integer
        Private atual As Integer = -1
        Private fechado As Boolean

        Friend Sub New(c As SqliteCommand, con As OleDbConnection, fecharConexao As Boolean)
            Dim texto = c.CommandText
            Using comando = c, r = c.ExecuteReader()
                Dim n = r.FieldCount
                ReDim nomes(n - 1), nomesTipo(n - 1), tipos(n - 1)
                For i = 0 To n - 1
                    nomes(i) = r.GetName(i)
                    nomesTipo(i) = r.GetDataTypeName(i)
                    tipos(i) = r.GetFieldType(i)
                Next
                If n > 0 Then esquema = r.GetSchemaTable()
                While r.Read()
                    Dim linha(n - 1) As Object
                    r.GetValues(linha)
                    linhas.Add(linha)
                End While
                afetados = r.RecordsAffected
            End Using
            ' Jet hands such an expression of a CURRENCY column back as CURRENCY (Decimal, four places);
            ' SQLite gives an expression no declared type, so its values come as plain numbers.
            Dim moedas As New Lazy(Of Boolean())(Function() OleDbJet.Moedas(texto, con.Db))
            For i = 0 To nomes.Length - 1
                If String.IsNullOrEmpty(nomesTipo(i)) AndAlso (tipos(i) Is GetType(Double) OrElse tipos(i) Is GetType(Long)) AndAlso i < moedas.Value.Length AndAlso moedas.Value(i) Then
                    tipos(i) = GetType(Decimal)
                    For Each linha In linhas
                        If linha(i) IsNot DBNull.Value Then linha(i) = Math.Round(Convert.ToDecimal(linha(i)), 4)
                    Next
                End If
            Next
            Me.con = con
            Me.fecharConexao = fecharConexao
            con.Leitores.Add(Me)
        End Sub

        Public Overrides Sub Close()
            If fechado Then Return
            fechado = True
            con.Leitores.Remove(Me)
            If fecharConexao Then con.Close()
        End Sub

        Public Overrides Function Read() As Boolean
            If fechado OrElse atual >= linhas.Count Then Return False
            atual += 1
            Return atual < linhas.Count
        End Function
        Public Overrides Function NextResult() As Boolean
            Return False
        End Function
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return linhas.Count > 0
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return fechado
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return nomes.Length
            End Get
        End Property
        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return afetados
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property
        Public Overrides Function GetOrdinal(name As String) As Integer
            For i = 0 To nomes.Length - 1
                If String.Equals(nomes(i), name, StringComparison.CurrentCultureIgnoreCase) Then Return i
            Next
            Throw New IndexOutOfRangeException(name)
        End Function
        Public Overrides Function GetValue(ordinal As Integer) As Object
            If atual < 0 OrElse atual >= linhas.Count Then Throw New InvalidOperationException("No current row.")
            Return linhas(atual)(ordinal)
        End Function
        Public Overrides Function GetValues(values() As Object) As Integer
            Dim n = Math.Min(values.Length, nomes.Length)
            For i = 0 To n - 1
                values(i) = GetValue(i)
            Next
            Return n
        End Function
        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return GetValue(ordinal) Is DBNull.Value
        End Function
        Public Overrides Function GetName(ordinal As Integer) As String
            Return nomes(ordinal)
        End Function
        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return nomesTipo(ordinal)
        End Function
        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return tipos(ordinal)
        End Function
        Public Overrides Function GetSchemaTable() As DataTable
            Return esquema
        End Function
        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(ordinal))
        End Function
        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal))
        End Function
        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Dim dados = DirectCast(GetValue(ordinal), Byte())
            If buffer Is Nothing Then Return dados.Length
            Dim n = CInt(Math.Max(0, Math.Min(length, dados.Length - dataOffset)))
            Array.Copy(dados, dataOffset, buffer, bufferOffset, n)
            Return n
        End Function
        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return Convert.ToChar(GetValue(ordinal))
        End Function
        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Dim texto = GetString(ordinal)
            If buffer Is Nothing Then Return texto.Length
            Dim n = CInt(Math.Max(0, Math.Min(length, texto.Length - dataOffset)))
            texto.CopyTo(CInt(dataOffset), buffer, bufferOffset, n)
            Return n
        End Function
        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return Convert.ToDateTime(GetValue(ordinal))
        End Function
        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(ordinal))
        End Function
        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return Convert.ToDouble(GetValue(ordinal))
        End Function
        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return Convert.ToSingle(GetValue(ordinal))
        End Function
        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return DirectCast(GetValue(ordinal), Guid)
        End Function
        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return Convert.ToInt16(GetValue(ordinal))
        End Function
        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return Convert.ToInt32(GetValue(ordinal))
        End Function
        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return Convert.ToInt64(GetValue(ordinal))
        End Function
        Public Overrides Function GetString(ordinal As Integer) As String
            Return Convert.ToString(GetValue(ordinal))
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function
    End Class

    Public NotInheritable Class OleDbDataAdapter
        Implements IDisposable

        Public Sub New()
        End Sub

        Public Sub New(selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Sub New(selectCommandText As String, selectConnectionString As String)
            SelectCommand = New OleDbCommand(selectCommandText, New OleDbConnection(selectConnectionString))
        End Sub

        Public Property SelectCommand As OleDbCommand

        Public Function Fill(dataSet As DataSet) As Integer
            Return Fill(dataSet, "Table")
        End Function

        Public Function Fill(dataSet As DataSet, srcTable As String) As Integer
            Dim dt = dataSet.Tables(srcTable)
            If dt Is Nothing Then dt = dataSet.Tables.Add(srcTable)
            Return Fill(dt)
        End Function

        ' As DbDataAdapter.Fill: opens a closed connection for the query and closes it again; each
        ' result column becomes a DataTable column (a repeated name gets a number) and each row a row.
        Public Function Fill(dataTable As DataTable) As Integer
            Dim con = SelectCommand.Connection
            Dim abriu = con.State = ConnectionState.Closed
            If abriu Then con.Open()
            Try
                Using r = SelectCommand.ExecuteReader()
                    Dim colunas(r.FieldCount - 1) As DataColumn
                    For i = 0 To r.FieldCount - 1
                        Dim nome = r.GetName(i)
                        If String.IsNullOrEmpty(nome) Then nome = "Column" & (i + 1)
                        Dim c = dataTable.Columns(nome)
                        If c IsNot Nothing AndAlso Array.IndexOf(colunas, c) >= 0 Then
                            Dim n = 1
                            Do While dataTable.Columns.Contains(nome & n)
                                n += 1
                            Loop
                            nome &= n
                            c = Nothing
                        End If
                        If c Is Nothing Then c = dataTable.Columns.Add(nome, r.GetFieldType(i))
                        colunas(i) = c
                    Next
                    Dim linhas = 0
                    dataTable.BeginLoadData()
                    Do While r.Read()
                        Dim linha = dataTable.NewRow()
                        For i = 0 To colunas.Length - 1
                            Dim v = r.GetValue(i)
                            If v IsNot DBNull.Value AndAlso Not colunas(i).DataType.IsInstanceOfType(v) Then
                                Try
                                    v = Convert.ChangeType(v, colunas(i).DataType)
                                Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is FormatException
                                    ' Here a value that cannot be converted to an existing
                                    ' column's type quietly becomes DBNull. A real Fill would fail
                                    ' instead, because DataRow throws an ArgumentException when it
                                    ' cannot store the value.
                                    v = DBNull.Value
                                End Try
                            End If
                            linha(colunas(i)) = v
                        Next
                        dataTable.Rows.Add(linha)
                        linha.AcceptChanges() ' AcceptChangesDuringFill: the rows come in Unchanged
                        linhas += 1
                    Loop
                    dataTable.EndLoadData()
                    Return linhas
                End Using
            Finally
                If abriu Then con.Close()
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public NotInheritable Class OleDbException
        Inherits DbException

        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public NotInheritable Class OleDbSchemaGuid
        ''' <summary>
        ''' Only the Tables and Columns GUIDs exist here, while the real class exposes many more
        ''' schema GUIDs.
        ''' </summary>
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Columns As New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
    End Class

End Namespace
