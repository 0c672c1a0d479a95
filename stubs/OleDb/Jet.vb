' Stands in for the Jet 4.0 / SQL-Server engines behind System.Data.OleDb: database files, SQL dialect and functions, on SQLite (Mono.Data.Sqlite).
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    ' The database files: a connection string names a file (Jet: Data Source; SQL Server: the
    ' Initial Catalog, as <catalog>.mdb beside the program). A file that is missing is made from
    ' the script Banco\<name>.sql beside the program, when there is one.
    Friend NotInheritable Class OleDbBanco

        Friend Shared Function Arquivo(connectionString As String, ByRef sqlServer As Boolean) As String
            Dim chaves As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each parte In If(connectionString, "").Split(";"c)
                Dim i = parte.IndexOf("="c)
                If i > 0 Then chaves(parte.Substring(0, i).Trim()) = parte.Substring(i + 1).Trim()
            Next
            Dim provedor = If(chaves.ContainsKey("Provider"), chaves("Provider"), "")
            ' Any provider naming neither Jet nor ACE is taken as SQL Server, but no server is
            ' contacted. The Initial Catalog, or else Database, becomes a file <catalog>.mdb in
            ' the program's folder, opened through SQLite like a Jet file.
            sqlServer = provedor <> "" AndAlso provedor.IndexOf("Jet", StringComparison.OrdinalIgnoreCase) < 0 AndAlso provedor.IndexOf("ACE", StringComparison.OrdinalIgnoreCase) < 0
            If sqlServer Then
                Dim banco = If(chaves.ContainsKey("Initial Catalog"), chaves("Initial Catalog"), If(chaves.ContainsKey("Database"), chaves("Database"), ""))
                Return Caminho(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, banco & ".mdb"))
            End If
            Return Caminho(If(chaves.ContainsKey("Data Source"), chaves("Data Source"), ""))
        End Function

        ' A Windows path on this machine: "\" is "/", repeated separators fold, and each name
        ' that does not exist as written is looked up ignoring case.
        Friend Shared Function Caminho(p As String) As String
            p = Regex.Replace(p.Replace("\"c, "/"c), "/{2,}", "/")
            If p = "" Then Return p
            If Not Path.IsPathRooted(p) Then p = Path.Combine(Directory.GetCurrentDirectory(), p)
            Dim partes = p.Split("/"c)
            Dim atual = "/"
            For i = 1 To partes.Length - 1
                If partes(i) = "" OrElse partes(i) = "." Then Continue For
                Dim proximo = Path.Combine(atual, partes(i))
                If Not File.Exists(proximo) AndAlso Not Directory.Exists(proximo) AndAlso Directory.Exists(atual) Then
                    For Each e In Directory.GetFileSystemEntries(atual)
                        If String.Equals(Path.GetFileName(e), partes(i), StringComparison.OrdinalIgnoreCase) Then proximo = e : Exit For
                    Next
                End If
                atual = proximo
            Next
            Return atual
        End Function

        Friend Shared Function Abrir(connectionString As String, ByRef sqlServer As Boolean) As SqliteConnection
            OleDbJet.Registrar()
            Dim nome = Arquivo(connectionString, sqlServer)
            SyncLock GetType(OleDbBanco)
                If File.Exists(nome) Then Return Conectar(nome)
                ' OleDb fails on any missing database file, but here the error comes only when no
                ' name was given, no script exists for the name or the file's folder is missing;
                ' otherwise the file is created.
                If nome = "" OrElse Script(nome) Is Nothing OrElse Not Directory.Exists(Path.GetDirectoryName(nome)) Then
                    Throw New OleDbException("Could not find file '" & nome & "'.", Nothing)
                End If
                Return Criar(nome)
            End SyncLock
        End Function

        Private Shared Function Script(nome As String) As String
            Dim s = Caminho(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Banco", Path.GetFileNameWithoutExtension(nome) & ".sql"))
            Return If(File.Exists(s), s, Nothing)
        End Function

        ' Makes the database from its script. The databases its rows name in a bancodedados column
        ' (Empresa's main database) are made too, as the program looks for that file before opening it.
        Private Shared Function Criar(nome As String) As SqliteConnection
            Dim db = Conectar(nome)
            Using c = db.CreateCommand()
                ' Text columns compare, sort and group without regard to case, as Jet's do.
                c.CommandText = "PRAGMA journal_mode=WAL;" & Regex.Replace(File.ReadAllText(Script(nome)), "(""\s+TEXT(\(\d+\))?)", "$1 COLLATE jettext", RegexOptions.IgnoreCase)
                ' @pasta: the folder of the new database, as the program writes paths.
                c.Parameters.AddWithValue("@pasta", Path.GetDirectoryName(nome).Replace("/"c, "\"c) & "\")
                c.ExecuteNonQuery()
            End Using
            Dim nomeados As New List(Of String)
            For Each t In Tabelas(db)
                Gatilhos(db, t)
                If Not Colunas(db, t).Exists(Function(k) String.Equals(k.Key, "bancodedados", StringComparison.OrdinalIgnoreCase)) Then Continue For
                Using c = db.CreateCommand()
                    c.CommandText = "select bancodedados from """ & t & """ where bancodedados is not null"
                    Using r = c.ExecuteReader()
                        While r.Read()
                            nomeados.Add(Caminho(Convert.ToString(r(0))))
                        End While
                    End Using
                End Using
            Next
            For Each n In nomeados
                If Not File.Exists(n) AndAlso Script(n) IsNot Nothing AndAlso Directory.Exists(Path.GetDirectoryName(n)) Then Criar(n).Close()
            Next
            Return db
        End Function

        Private Shared Function Conectar(nome As String) As SqliteConnection
            Dim db As New SqliteConnection("Data Source=" & nome & ";Journal Mode=WAL")
            db.Open()
            Using c = db.CreateCommand()
                c.CommandText = "PRAGMA busy_timeout=10000"
                c.ExecuteNonQuery()
            End Using
            Return db
        End Function

        Friend Shared Function Tabelas(db As SqliteConnection) As List(Of String)
            Dim lista As New List(Of String)
            Using c = db.CreateCommand()
                c.CommandText = "select name from sqlite_master where type='table' and name not like 'sqlite%' order by name"
                Using r = c.ExecuteReader()
                    While r.Read()
                        lista.Add(r.GetString(0))
                    End While
                End Using
            End Using
            Return lista
        End Function

        Friend Shared Function Colunas(db As SqliteConnection, tabela As String) As List(Of KeyValuePair(Of String, String))
            Dim lista As New List(Of KeyValuePair(Of String, String))
            Using c = db.CreateCommand()
                c.CommandText = "PRAGMA table_info(""" & tabela.Replace("""", """""") & """)"
                Using r = c.ExecuteReader()
                    While r.Read()
                        lista.Add(New KeyValuePair(Of String, String)(Convert.ToString(r("name")), Convert.ToString(r("type"))))
                    End While
                End Using
            End Using
            Return lista
        End Function

        ' Jet stores what a statement writes in the column's own type: text such as '12,50' or
        ' '15/12/2026' written to a number, date or yes/no column is turned into that type.
        ' SQLite keeps the text, so triggers convert it after each insert and update.
        Friend Shared Sub Gatilhos(db As SqliteConnection, tabela As String)
            Dim t = """" & tabela.Replace("""", """""") & """"
            Dim sets As New List(Of String), quando As New List(Of String)
            For Each c In Colunas(db, tabela)
                Dim tipo = Regex.Replace(c.Value.ToUpperInvariant(), "\(.*$", "").Trim()
                Dim f As String
                Select Case tipo
                    Case "DATETIME", "DATE", "TIME", "SMALLDATETIME" : f = "jetdate"
                    Case "CURRENCY", "MONEY", "DOUBLE", "FLOAT", "REAL", "SINGLE", "DECIMAL", "NUMERIC", "NUMBER",
                         "INTEGER", "INT", "LONG", "SMALLINT", "SHORT", "BYTE", "COUNTER", "AUTOINCREMENT", "BIGINT" : f = "jetnum"
                    Case "YESNO", "BIT", "BOOLEAN", "LOGICAL" : f = "jetbool"
                    Case Else : Continue For
                End Select
                Dim col = """" & c.Key.Replace("""", """""") & """"
                sets.Add(col & "=" & f & "(" & col & ")")
                quando.Add("typeof(NEW." & col & ")='text'" & If(f = "jetbool", " OR NEW." & col & "=1", ""))
            Next
            Using c = db.CreateCommand()
                Dim nome = """jet_" & tabela.Replace("""", """""")
                c.CommandText = "DROP TRIGGER IF EXISTS " & nome & "_i"";DROP TRIGGER IF EXISTS " & nome & "_u"";"
                If sets.Count > 0 Then
                    Dim corpo = " WHEN " & String.Join(" OR ", quando) & " BEGIN UPDATE " & t & " SET " & String.Join(",", sets) & " WHERE rowid=NEW.rowid; END;"
                    c.CommandText &= "CREATE TRIGGER " & nome & "_i"" AFTER INSERT ON " & t & " FOR EACH ROW" & corpo &
                                     "CREATE TRIGGER " & nome & "_u"" AFTER UPDATE ON " & t & " FOR EACH ROW" & corpo
                End If
                c.ExecuteNonQuery()
            End Using
        End Sub
    End Class

    ' The Jet and T-SQL forms the program sends, in SQLite's terms.
    Friend NotInheritable Class OleDbJet

        Private Shared registrado As Boolean
        ' Whether the statement being run is a SQL Server's (set by Traduzir, read by its triggers and functions).
        <ThreadStatic> Private Shared servidor As Boolean

        Friend Shared Sub Registrar()
            If registrado Then Return
            For Each t In {GetType(FuncFormat), GetType(FuncInt), GetType(FuncUCase), GetType(FuncLCase), GetType(FuncLen), GetType(FuncMid),
                           GetType(FuncConvert), GetType(FuncJetDate), GetType(FuncJetNum), GetType(FuncJetBool), GetType(FuncJetText)}
                SqliteFunction.RegisterFunction(t)
            Next
            registrado = True
        End Sub

        ' Rewrites one statement: #date# literals, "text" literals, & concatenation, True/False,
        ' convert(type, ...), DELETE * and TOP n. Date text compared in a WHERE is read in the
        ' program's culture (as Jet does) and stored dates are compared in one form. Adds to
        ' comparacoes, for each ? in order, whether it stands in such a comparison.
        Friend Shared Function Traduzir(sql As String, sqlServer As Boolean, comparacoes As List(Of Boolean)) As String
            servidor = sqlServer
            Dim s = If(sql, "")
            Dim sb As New StringBuilder(s.Length + 16)
            Dim i = 0, n = s.Length
            Dim depoisWhere = False, entreBetween = False
            Dim ultimo = ""
            Dim comparando = Function() depoisWhere AndAlso (ultimo = "=" OrElse ultimo = "<" OrElse ultimo = ">" OrElse ultimo = "<=" OrElse
                                 ultimo = ">=" OrElse ultimo = "<>" OrElse ultimo = "!=" OrElse ultimo = "between" OrElse (ultimo = "and" AndAlso entreBetween))
            While i < n
                Dim ch = s(i)
                If ch = "'"c OrElse ch = """"c Then
                    Dim texto As New StringBuilder
                    Dim j = i + 1
                    While j < n
                        If s(j) = ch Then
                            If j + 1 < n AndAlso s(j + 1) = ch Then texto.Append(ch) : j += 2 : Continue While
                            Exit While
                        End If
                        texto.Append(s(j))
                        j += 1
                    End While
                    Dim d = If(comparando(), DataTexto(texto.ToString()), Nothing)
                    sb.Append("'").Append(If(d, texto.ToString()).Replace("'", "''")).Append("'")
                    If ultimo = "and" Then entreBetween = False
                    ultimo = "lit"
                    i = j + 1
                ElseIf ch = "["c Then
                    Dim j = s.IndexOf("]"c, i)
                    If j < 0 Then j = n - 1
                    sb.Append(s, i, j - i + 1)
                    ultimo = "id"
                    i = j + 1
                ElseIf ch = "#"c AndAlso s.IndexOf("#"c, i + 1) > 0 AndAlso DataJet(s.Substring(i + 1, s.IndexOf("#"c, i + 1) - i - 1)) IsNot Nothing Then
                    Dim j = s.IndexOf("#"c, i + 1)
                    sb.Append("'").Append(DataJet(s.Substring(i + 1, j - i - 1))).Append("'")
                    If ultimo = "and" Then entreBetween = False
                    ultimo = "lit"
                    i = j + 1
                ElseIf ch = "&"c Then
                    sb.Append("||")
                    ultimo = "&"
                    i += 1
                ElseIf ch = "?"c Then
                    comparacoes.Add(comparando())
                    If ultimo = "and" Then entreBetween = False
                    sb.Append("?"c)
                    ultimo = "?"
                    i += 1
                ElseIf Char.IsLetter(ch) OrElse ch = "_"c Then
                    Dim j = i
                    While j < n AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "_"c)
                        j += 1
                    End While
                    Dim palavra = s.Substring(i, j - i)
                    Dim w = palavra.ToLowerInvariant()
                    Dim ponto = i > 0 AndAlso s(i - 1) = "."c
                    Dim k = j
                    While k < n AndAlso Char.IsWhiteSpace(s(k))
                        k += 1
                    End While
                    If (w = "true" OrElse w = "false") AndAlso Not ponto AndAlso (k >= n OrElse s(k) <> "("c) Then
                        sb.Append(If(w = "true", "-1", "0"))
                    ElseIf w = "convert" AndAlso k < n AndAlso s(k) = "("c Then
                        ' convert(decimal(15,2), x, 103): the type becomes a text argument.
                        Dim nivel = 0, m = k + 1
                        While m < n AndAlso Not (nivel = 0 AndAlso s(m) = ","c)
                            If s(m) = "("c Then nivel += 1
                            If s(m) = ")"c Then nivel -= 1
                            m += 1
                        End While
                        sb.Append("convert('").Append(s.Substring(k + 1, m - k - 1).Trim()).Append("'")
                        j = m
                    Else
                        ' SQLite folds only ASCII case in names; the shipped schemas write accented letters small.
                        sb.Append(New String(palavra.Select(Function(c) If(AscW(c) > 127, Char.ToLowerInvariant(c), c)).ToArray()))
                    End If
                    Select Case w
                        Case "where", "having", "on" : depoisWhere = True
                        Case "set" : depoisWhere = False
                        Case "between" : entreBetween = True
                    End Select
                    ultimo = w
                    i = j
                ElseIf Char.IsDigit(ch) Then
                    Dim j = i
                    While j < n AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "."c)
                        j += 1
                    End While
                    sb.Append(s, i, j - i)
                    If ultimo = "and" Then entreBetween = False
                    ultimo = "num"
                    i = j
                ElseIf "<>=!".IndexOf(ch) >= 0 Then
                    Dim j = i
                    While j < n AndAlso "<>=!".IndexOf(s(j)) >= 0
                        j += 1
                    End While
                    ultimo = s.Substring(i, j - i)
                    sb.Append(ultimo)
                    i = j
                Else
                    sb.Append(ch)
                    If Not Char.IsWhiteSpace(ch) Then ultimo = ch
                    i += 1
                End If
            End While
            Dim r = Regex.Replace(sb.ToString(), "^\s*delete\s+\*\s*from\b", "DELETE FROM", RegexOptions.IgnoreCase)
            ' Only a TOP right after the statement's opening SELECT or SELECT DISTINCT becomes a
            ' trailing LIMIT. A TOP inside a subquery, TOP n PERCENT and Jet's return of extra
            ' rows tied on the ORDER BY value at the cut-off are not reproduced.
            Dim top = Regex.Match(r, "^(\s*select\s+(?:distinct\s+)?)top\s+(\d+)\s+", RegexOptions.IgnoreCase)
            If top.Success Then r = top.Groups(1).Value & r.Substring(top.Length).TrimEnd().TrimEnd(";"c) & " LIMIT " & top.Groups(2).Value
            Return r
        End Function

        ' Which items of a SELECT are money as Jet types them: an item that reads a CURRENCY column of a
        ' table the statement names (a sum, product or difference of money is money), divides nothing
        ' (a quotient is a Double) and counts nothing. The tables are looked up once, and only when an
        ' item could be money.
        Friend Shared Function Moedas(sql As String, db As SqliteConnection) As Boolean()
            Dim inicio = Regex.Match(sql, "^\s*select\s+(distinct\s+)?", RegexOptions.IgnoreCase), from = New Regex("\G\s+from\b", RegexOptions.IgnoreCase)
            If Not inicio.Success Then Return {}
            Dim itens As New List(Of String), nivel = 0, de = inicio.Length, fecha = ChrW(0)
            For p = inicio.Length To sql.Length
                Dim ch = If(p < sql.Length, sql(p), ","c)
                If fecha <> ChrW(0) Then
                    If ch = fecha Then fecha = ChrW(0)
                ElseIf ch = "'"c OrElse ch = "["c Then
                    fecha = If(ch = "["c, "]"c, ch)
                ElseIf ch = "("c OrElse ch = ")"c Then
                    nivel += If(ch = "("c, 1, -1)
                ElseIf nivel = 0 AndAlso (ch = ","c OrElse from.IsMatch(sql, p)) Then
                    itens.Add(sql.Substring(de, p - de))
                    If ch <> ","c Then Exit For
                    de = p + 1
                End If
            Next
            Dim Nomes = Function(t As String) New HashSet(Of String)(Regex.Matches(t, "[\p{L}_][\p{L}\p{N}_]*").Cast(Of Match).Select(Function(m) m.Value), StringComparer.OrdinalIgnoreCase)
            Dim lidos = itens.Select(Function(x) Regex.Replace(Regex.Replace(x, "'[^']*'", ""), "\s+as\s+(\[[^\]]*\]|\S+)\s*$", "", RegexOptions.IgnoreCase)) _
                .Select(Function(x) If(x.Contains("/") OrElse Regex.IsMatch(x, "^\s*count\s*\(", RegexOptions.IgnoreCase), New HashSet(Of String), Nomes(x))).ToList()
            If lidos.All(Function(l) l.Count = 0) Then Return New Boolean(lidos.Count - 1) {}
            Dim citados = Nomes(sql)
            Dim dinheiro As New HashSet(Of String)(OleDbBanco.Tabelas(db).Where(Function(t) citados.Contains(t)).SelectMany(Function(t) OleDbBanco.Colunas(db, t)) _
                .Where(Function(c) c.Value.Trim().ToUpperInvariant() = "CURRENCY").Select(Function(c) c.Key), StringComparer.OrdinalIgnoreCase)
            Return lidos.Select(Function(l) l.Overlaps(dinheiro)).ToArray()
        End Function

        ' A parameter value as SQLite takes it, with dates, money and yes/no stored as Jet compares them.
        Friend Shared Function Valor(v As Object, comparacao As Boolean) As Object
            If v Is Nothing Then Return DBNull.Value
            If TypeOf v Is Date Then Return Canonica(CDate(v))
            ' A Decimal reaches SQLite as a Double, so money keeps only about fifteen significant
            ' digits with binary rounding. Jet's Currency is an exact scaled integer with four
            ' decimals.
            If TypeOf v Is Decimal OrElse TypeOf v Is Single Then Return Convert.ToDouble(v)
            If TypeOf v Is Boolean Then Return If(CBool(v), -1L, 0L)
            If TypeOf v Is Char Then Return v.ToString()
            If comparacao AndAlso TypeOf v Is String Then Return If(DataTexto(CStr(v)), v)
            Return v
        End Function

        Friend Shared Function Canonica(d As Date) As String
            Return d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        Private Shared ReadOnly FormaData As New Regex("^\s*(\d{1,4})([-/.])(\d{1,2})\2(\d{1,4})(?:[ T]+(\d{1,2}):(\d{2})(?::(\d{2}))?(?:\.\d+)?\s*([AaPp][Mm])?)?\s*$")
        Private Shared ReadOnly FormaHora As New Regex("^\s*(\d{1,2}):(\d{2})(?::(\d{2}))?\s*([AaPp][Mm])?\s*$")

        ' #date# literal: year first, else month/day as Jet reads it (day/month when the first
        ' number cannot be a month); a time alone is on Jet's day zero, 30/12/1899.
        Friend Shared Function DataJet(s As String) As String
            Return Data(s, True)
        End Function

        ' Date text in the program's culture (d/m/y or m/d/y as its short date); Nothing when the
        ' text is no date.
        Friend Shared Function DataTexto(s As String) As String
            Return Data(s, False)
        End Function

        Private Shared Function Data(s As String, jet As Boolean) As String
            Dim h = 0, mi = 0, se = 0
            Dim m = FormaData.Match(s)
            If Not m.Success Then
                Dim t = FormaHora.Match(s)
                If Not t.Success OrElse Not Hora(t.Groups(1).Value, t.Groups(2).Value, t.Groups(3).Value, t.Groups(4).Value, h, mi, se) Then Return Nothing
                Return Canonica(New Date(1899, 12, 30, h, mi, se))
            End If
            Dim a = CInt(m.Groups(1).Value), b = CInt(m.Groups(3).Value), c = CInt(m.Groups(4).Value)
            Dim ano, mes, dia As Integer
            If m.Groups(1).Value.Length > 2 Then
                ' A SQL Server in the dmy date format reads 'yyyy/dd/MM' (ConverteDataSQL's, TipoDataSQL 103) year/day/month.
                ano = a : If servidor AndAlso Not jet AndAlso m.Groups(2).Value = "/" Then dia = b : mes = c Else mes = b : dia = c
            Else
                ano = If(m.Groups(4).Value.Length > 2, c, If(c < 30, 2000 + c, 1900 + c))
                Dim mesPrimeiro = If(jet, a <= 12, CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.TrimStart().StartsWith("M", StringComparison.OrdinalIgnoreCase))
                If mesPrimeiro Then mes = a : dia = b Else dia = a : mes = b
            End If
            If m.Groups(5).Success AndAlso Not Hora(m.Groups(5).Value, m.Groups(6).Value, m.Groups(7).Value, m.Groups(8).Value, h, mi, se) Then Return Nothing
            If ano < 1 OrElse ano > 9999 OrElse mes < 1 OrElse mes > 12 OrElse dia < 1 OrElse dia > Date.DaysInMonth(ano, mes) Then Return Nothing
            Return Canonica(New Date(ano, mes, dia, h, mi, se))
        End Function

        Private Shared Function Hora(hs As String, ms As String, ss As String, ampm As String, ByRef h As Integer, ByRef mi As Integer, ByRef se As Integer) As Boolean
            h = CInt(hs) : mi = CInt(ms) : se = If(ss = "", 0, CInt(ss))
            If ampm <> "" Then
                If h < 1 OrElse h > 12 Then Return False
                h = h Mod 12 + If(ampm.ToUpperInvariant() = "PM", 12, 0)
            End If
            Return h < 24 AndAlso mi < 60 AndAlso se < 60
        End Function

        ' A stored value that is a date: the canonical text, or any date text.
        Friend Shared Function ComoData(v As Object, ByRef d As Date) As Boolean
            If TypeOf v Is Date Then d = CDate(v) : Return True
            If Not TypeOf v Is String Then Return False
            Dim c = DataTexto(CStr(v))
            If c Is Nothing Then Return False
            d = Date.ParseExact(c, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            Return True
        End Function

        ' Number text in the program's culture, else with a "." decimal.
        Friend Shared Function Numero(v As Object, ByRef x As Double) As Boolean
            If TypeOf v Is Long OrElse TypeOf v Is Double OrElse TypeOf v Is Integer Then x = Convert.ToDouble(v) : Return True
            If Not TypeOf v Is String Then Return False
            Dim s = CStr(v).Trim()
            Return Double.TryParse(s, NumberStyles.Number Or NumberStyles.AllowCurrencySymbol, CultureInfo.CurrentCulture, x) OrElse
                   Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, x)
        End Function

        Friend Shared Function Nulo(args As Object()) As Boolean
            Return args.Length = 0 OrElse args(0) Is Nothing OrElse TypeOf args(0) Is DBNull
        End Function
    End Class

    ' Format(value, format): VB's Format, dates read from their stored text; Jet's hh is 24-hour
    ' and its minutes after ":" may be written MM or nn.
    <SqliteFunction(Name:="format", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend NotInheritable Class FuncFormat
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If OleDbJet.Nulo(args) Then Return DBNull.Value
            Dim f = If(args.Length > 1, Convert.ToString(args(1)), "")
            Dim d As Date, x As Double
            If OleDbJet.ComoData(args(0), d) Then
                If f.IndexOf("AM/PM", StringComparison.OrdinalIgnoreCase) < 0 Then f = f.Replace("hh", "HH")
                f = Regex.Replace(f.Replace("nn", "mm"), "(?<=[Hh]:)MM|:MM(?=:)", Function(mm) mm.Value.ToLowerInvariant())
                Return Strings.Format(d, If(f = "", "G", f))
            End If
            If OleDbJet.Numero(args(0), x) AndAlso f <> "" Then Return Strings.Format(x, f)
            Return Convert.ToString(args(0))
        End Function
    End Class

    <SqliteFunction(Name:="int", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend NotInheritable Class FuncInt
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Dim x As Double
            If OleDbJet.Nulo(args) OrElse Not OleDbJet.Numero(args(0), x) Then Return DBNull.Value
            Return CLng(Math.Floor(x))
        End Function
    End Class

    <SqliteFunction(Name:="ucase", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend NotInheritable Class FuncUCase
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return If(OleDbJet.Nulo(args), DBNull.Value, CObj(Convert.ToString(args(0)).ToUpper()))
        End Function
    End Class

    <SqliteFunction(Name:="lcase", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend NotInheritable Class FuncLCase
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return If(OleDbJet.Nulo(args), DBNull.Value, CObj(Convert.ToString(args(0)).ToLower()))
        End Function
    End Class

    <SqliteFunction(Name:="len", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend NotInheritable Class FuncLen
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Return If(OleDbJet.Nulo(args), DBNull.Value, CObj(CLng(Convert.ToString(args(0)).Length)))
        End Function
    End Class

    <SqliteFunction(Name:="mid", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend NotInheritable Class FuncMid
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If OleDbJet.Nulo(args) Then Return DBNull.Value
            Dim s = Convert.ToString(args(0))
            Return If(args.Length > 2, Mid(s, Convert.ToInt32(args(1)), Convert.ToInt32(args(2))), Mid(s, Convert.ToInt32(args(1))))
        End Function
    End Class

    ' T-SQL convert(type, value[, style]): decimal(p,s) rounds, char/varchar gives text, style 103
    ' writes a date dd/mm/yyyy and 101 mm/dd/yyyy.
    <SqliteFunction(Name:="convert", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend NotInheritable Class FuncConvert
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If args.Length < 2 OrElse args(1) Is Nothing OrElse TypeOf args(1) Is DBNull Then Return DBNull.Value
            Dim tipo = Convert.ToString(args(0)).ToLowerInvariant()
            Dim v = args(1)
            Dim x As Double, d As Date
            If tipo.StartsWith("decimal") OrElse tipo.StartsWith("numeric") OrElse tipo.StartsWith("money") Then
                Dim escala = Regex.Match(tipo, ",\s*(\d+)")
                If Not OleDbJet.Numero(v, x) Then Throw New InvalidCastException("Error converting data type to numeric.")
                Return Math.Round(x, If(escala.Success, CInt(escala.Groups(1).Value), If(tipo.StartsWith("money"), 4, 0)), MidpointRounding.AwayFromZero)
            End If
            If tipo.StartsWith("int") OrElse tipo.StartsWith("bigint") Then
                If Not OleDbJet.Numero(v, x) Then Throw New InvalidCastException("Conversion failed.")
                Return CLng(Math.Truncate(x))
            End If
            Dim estilo = If(args.Length > 2, Convert.ToString(args(2)), "")
            If estilo <> "" AndAlso OleDbJet.ComoData(v, d) Then
                ' Only styles 103, 101, 108 and 112 are written as dates here, while SQL Server
                ' knows many more. For any other style, a date target type gives the canonical
                ' yyyy-MM-dd HH:mm:ss text and other types give the value's invariant text.
                Select Case estilo
                    Case "103" : Return d.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
                    Case "101" : Return d.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)
                    Case "108" : Return d.ToString("HH:mm:ss", CultureInfo.InvariantCulture)
                    Case "112" : Return d.ToString("yyyyMMdd", CultureInfo.InvariantCulture)
                End Select
            End If
            If tipo.StartsWith("date") AndAlso OleDbJet.ComoData(v, d) Then Return OleDbJet.Canonica(d)
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function
    End Class

    <SqliteFunction(Name:="jetdate", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend NotInheritable Class FuncJetDate
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            If OleDbJet.Nulo(args) Then Return DBNull.Value
            If TypeOf args(0) Is String AndAlso CStr(args(0)).Trim() = "" Then Return DBNull.Value
            Return If(TypeOf args(0) Is String, If(OleDbJet.DataTexto(CStr(args(0))), args(0)), args(0))
        End Function
    End Class

    <SqliteFunction(Name:="jetnum", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend NotInheritable Class FuncJetNum
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Dim x As Double
            If OleDbJet.Nulo(args) Then Return DBNull.Value
            If TypeOf args(0) Is String AndAlso CStr(args(0)).Trim() = "" Then Return DBNull.Value
            If Not TypeOf args(0) Is String OrElse Not OleDbJet.Numero(args(0), x) Then Return args(0)
            If x = Math.Floor(x) AndAlso Math.Abs(x) < 9.0E+15 Then Return CLng(x)
            Return x
        End Function
    End Class

    <SqliteFunction(Name:="jetbool", Arguments:=1, FuncType:=FunctionType.Scalar)>
    Friend NotInheritable Class FuncJetBool
        Inherits SqliteFunction
        Public Overrides Function Invoke(args() As Object) As Object
            Dim x As Double
            If OleDbJet.Nulo(args) Then Return DBNull.Value
            Dim s = Convert.ToString(args(0)).Trim()
            If String.Equals(s, "True", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(s, "Yes", StringComparison.OrdinalIgnoreCase) Then Return -1L
            If String.Equals(s, "False", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(s, "No", StringComparison.OrdinalIgnoreCase) Then Return 0L
            If OleDbJet.Numero(args(0), x) Then Return If(x <> 0, -1L, 0L)
            Return args(0)
        End Function
    End Class

    <SqliteFunction(Name:="jettext", FuncType:=FunctionType.Collation)>
    Friend NotInheritable Class FuncJetText
        Inherits SqliteFunction
        Public Overrides Function Compare(param1 As String, param2 As String) As Integer
            ' This compares characters ordinally after upper-casing them, so accented letters sort
            ' by code point after Z ("Élan" after "Zebra"). Jet's general sort order places them
            ' beside their plain letter.
            Return String.Compare(param1, param2, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

End Namespace
