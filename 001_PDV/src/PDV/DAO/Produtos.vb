' Looks up rows in the produtos table over OLE DB and maps each row into Model.Produtos or
' Model.NCM objects. Each public method stores its SQL in the shared MySql variable and hands it
' to one of the private query helpers. The helpers open a new connection, run the command, and
' then call a mapper that reads the current row of the shared reader MyDR. Because cmd, MyDR and
' the connection variables are shared rather than local, a mapper is only valid while a helper has
' MyDR positioned on a row. Single-row helpers return one product or Nothing, and list helpers
' return a list or Nothing.
Imports System.Data.OleDb
Imports System.Data
Imports Pdv.Model
Namespace Pdv.DAO
Public Class Produtos
    ''' <summary>
    ''' Returns the Model.Produtos built from the first row whose estoque_codigo equals the
    ''' argument, or Nothing when no row matches or the query fails. The return type is Object, so
    ''' callers must cast.
    ''' </summary>
    Public Function ConsultarProdutoPorCódigo(ByVal CódigoProduto As String)

        MySql = "select * from produtos where estoque_codigo= ?"
        Return Consultar(MySql, CódigoProduto)

    End Function
    ''' <summary>
    ''' Despite the parameter name, the value is compared with the short-description column
    ''' estoque_descrreduzida, not with the product code.
    ''' </summary>
    Public Function ConsultarProdutoPorAtalho(ByVal CódigoProduto As String)

        MySql = "select * from produtos where estoque_descrreduzida= ?"
        Return Consultar(MySql, CódigoProduto)

    End Function
    ''' <summary>
    ''' Uses exact equality, so a partial description such as "CAFE" will not find "CAFE 500G".
    ''' </summary>
    Public Function ConsultarProdutoPorDescrição(ByVal DescriçãoDoProduto As String)

        MySql = "select * from produtos where estoque_descrição= ?"
        Return Consultar(MySql, DescriçãoDoProduto)

    End Function
    Public Function ConsultarProdutoPorCódigoBarras(ByVal CodBarras As String)

        MySql = "select * from produtos where estoque_codbarras= ?"
        Return Consultar(MySql, CodBarras)

    End Function
    ''' <summary>
    ''' Returns a sorted list of distinct Model.NCM values rather than a count. Codes shorter than
    ''' eight characters are excluded: "8471" is dropped and "84713012" is kept. When no code
    ''' qualifies, the result is Nothing rather than an empty list.
    ''' </summary>
    Public Function ConsultarQuantidadeNCM()

        MySql = "select  distinct ncm  from produtos where ncm  is not  null and ncm <> '' and len(ncm)>7 order by ncm"
        Return ConsultarQuantidadeRegistros(MySql)

    End Function
    ''' <summary>
    ''' Returns a List(Of Model.Produtos) with every product carrying this exact ncm value, or
    ''' Nothing when there are none.
    ''' </summary>
    Public Function ConsultarProdutosPorNCM(ByVal ncm As String)

        MySql = "select  * from produtos where ncm=?"
        Return ConsultarProdutosNCM(MySql, ncm)

    End Function
    Public Function ConsultarProdutoPorReferência(ByVal Referência As String)

        MySql = "select * from produtos where estoque_referência= ?"
        Return Consultar(MySql, Referência)

    End Function
    ''' <summary>
    ''' Runs a parameterized query and maps only the first row. Errors are shown to the user and
    ''' turned into Nothing instead of propagating.
    ''' </summary>
    Private Function Consultar(ByVal mysql As String, ByVal ParamArray valores() As String)
        ConexaoGarmevio = New OleDbConnection(ConnectionString)
        cmd = New OleDbCommand(mysql, ConexaoGarmevio)
        ' OLE DB binds "?" placeholders by position, so the values must be passed in the same
        ' order as the placeholders appear in the SQL. A null value is sent as "", so Nothing
        ' searches for an empty column value.
        For Each valor As String In valores
            cmd.Parameters.AddWithValue("?", If(valor, ""))
        Next

        Try
            cmd.Connection.Open()
            ' With CloseConnection, closing the reader also closes the connection.
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.Read() Then
                ' Any further matching rows are ignored, because the method returns after the
                ' first Read.
                Return AtualizaCampos()
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' Because an error also yields Nothing, callers cannot tell a failed query apart from
            ' "not found".
            MsgBox("Erro: " & Err.Description)
            Return Nothing
        Finally
            ' All fields are copied into the model before the connection closes, so the returned
            ' object does not depend on the reader.
            If ConexaoGarmevio.State = ConnectionState.Open Then ConexaoGarmevio.Close()
        End Try

    End Function
    ''' <summary>
    ''' Same flow as Consultar, but it reads every row and rethrows errors to the caller instead of
    ''' showing a message.
    ''' </summary>
    Private Function ConsultarProdutosNCM(ByVal mysql As String, ByVal ParamArray valores() As String)
        Conexao = New OleDbConnection(ConnectionString)
        cmd = New OleDbCommand(mysql, Conexao)
        For Each valor As String In valores
            cmd.Parameters.AddWithValue("?", If(valor, ""))
        Next

        Try
            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            ' If there are no rows, the method returns Nothing, never an empty list, so callers
            ' must test for Nothing before iterating.
            If MyDR.HasRows = True Then
                Dim lista As New List(Of Model.Produtos)
                While MyDR.Read
                    lista.Add(AtualizaCampos())
                End While
                Return lista
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try

    End Function
    ''' <summary>
    ''' Takes no parameters and maps each row through AtualizaCamposNCM. The SQL must therefore
    ''' return a column named ncm.
    ''' </summary>
    Private Function ConsultarQuantidadeRegistros(ByVal mysql As String)
        Conexao = New OleDbConnection(ConnectionString)
        cmd = New OleDbCommand(mysql, Conexao)

        Try
            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.HasRows = True Then
                Dim listaNcm As New List(Of Model.NCM)
                While MyDR.Read
                    listaNcm.Add(AtualizaCamposNCM())
                End While
                Return listaNcm
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try

    End Function
    Private Function ConsultarRegistros(ByVal mysql As String)
        Conexao = New OleDbConnection(ConnectionString)
        cmd = New OleDbCommand(mysql, Conexao)

        Try
            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.HasRows = True Then
                Return AtualizaCampos()
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw ex
        Finally
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try

    End Function
    ''' <summary>
    ''' Builds a Model.Produtos from the row MyDR is currently on. Callers must have called Read
    ''' successfully first. Each nullable column gets a fixed default when it holds DBNull.
    ''' </summary>
    Private Function AtualizaCampos()

        Dim Produto As New Model.Produtos
        With Produto

            ' These three columns are assigned without a DBNull check, unlike every column below
            ' them.
            .estoque_codigo = MyDR("estoque_codigo")
            .estoque_descrição = MyDR("estoque_descrição")
            .estoque_referência = MyDR("estoque_referência")
            If IsDBNull(MyDR("estoque_codbarras")) Then
                .estoque_CodBarras = ""
            Else
                .estoque_CodBarras = MyDR("estoque_codbarras")
            End If

            If IsDBNull(MyDR("estoque_descrição2")) Then
                .estoque_descrição2 = " "
            Else
                ' Trimmed text gets one trailing space appended, so "  Caixa " becomes "Caixa ". A
                ' null value becomes a single space.
                .estoque_descrição2 = Trim(MyDR("estoque_descrição2")) & " "
            End If
            If IsDBNull(MyDR("estoque_descrReduzida")) Then
                .estoque_DescrReduzida = " "
            Else
                .estoque_DescrReduzida = MyDR("estoque_descrReduzida")
            End If

            If IsDBNull(MyDR("estoque_avista")) Then
                .estoque_avista = 0
            Else
                .estoque_avista = MyDR("estoque_avista")
            End If
            If IsDBNull(MyDR("estoque_tabela")) Then
                .estoque_tabela = 0
            Else
                .estoque_tabela = MyDR("estoque_tabela")
            End If
            If IsDBNull(MyDR("estoque_promocao")) Then
                .estoque_promocao = 0
            Else
                .estoque_promocao = MyDR("estoque_promocao")
            End If
            If IsDBNull(MyDR("estoque_desconto")) Then
                .estoque_desconto = 0
            Else
                .estoque_desconto = MyDR("estoque_desconto")
            End If
            If IsDBNull(MyDR("estoque_ultqte")) Then
                ' Some null defaults are the string "0" and others the number 0. The model's
                ' property types decide how each is stored.
                .estoque_ultqte = "0"
            Else
                .estoque_ultqte = MyDR("estoque_ultqte")
            End If
            If IsDBNull(MyDR("estoque_Cadastro")) Then
                ' A null date leaves the property at Nothing, which for a Date property is its
                ' minimum value.
                .estoque_Cadastro = Nothing
            Else
                .estoque_Cadastro = MyDR("estoque_Cadastro")
            End If

            If IsDBNull(MyDR("estoque_icms")) Then
                .estoque_icms = 0
            Else
                .estoque_icms = MyDR("estoque_icms")
            End If
            If IsDBNull(MyDR("estoque_margem")) Then
                .estoque_margem = 0
            Else
                .estoque_margem = MyDR("estoque_margem")
            End If
            If IsDBNull(MyDR("estoque_margem2")) Then
                .estoque_margem2 = 0
            Else
                .estoque_margem2 = MyDR("estoque_margem2")
            End If
            If IsDBNull(MyDR("estoque_margem3")) Then
                .estoque_margem3 = 0
            Else
                .estoque_margem3 = MyDR("estoque_margem3")
            End If
            If IsDBNull(MyDR("estoque_memo")) Then
                .estoque_memo = " "
            Else
                .estoque_memo = MyDR("estoque_memo")
            End If
            If IsDBNull(MyDR("estoque_ultprazo")) Then
                .estoque_ultprazo = "0"
            Else
                ' From here on, several numeric columns are also trimmed and given a trailing
                ' space, so a stored 12 arrives as the string "12 ". It then converts to whatever
                ' type the model property declares.
                .estoque_ultprazo = Trim(MyDR("estoque_ultprazo")) & " "
            End If
            If IsDBNull(MyDR("estoque_pesoliq")) Then
                .estoque_pesoliq = 0
            Else
                .estoque_pesoliq = Trim(MyDR("estoque_pesoliq")) & " "
            End If
            If IsDBNull(MyDR("estoque_custoMédio")) Then
                .estoque_custoMédio = 0
            Else
                .estoque_custoMédio = Trim(MyDR("estoque_custoMédio")) & " "
            End If
            If IsDBNull(MyDR("entradas")) Then
                .entradas = 0
            Else
                .entradas = Trim(MyDR("entradas")) & " "
            End If
            If IsDBNull(MyDR("estoque_anterior")) Then
                .Estoque_Anterior = 0
            Else
                .Estoque_Anterior = Trim(MyDR("estoque_anterior")) & " "
            End If
            If IsDBNull(MyDR("saídas")) Then
                .Saídas = 0
            Else
                .Saídas = Trim(MyDR("saídas")) & " "
            End If

            If IsDBNull(MyDR("estoque_reserva")) Then
                .estoque_reserva = 0
            Else
                .estoque_reserva = Trim(MyDR("estoque_reserva")) & " "
            End If
            If IsDBNull(MyDR("estoque_minimo")) Then
                .estoque_minimo = 0
            Else
                .estoque_minimo = Trim(MyDR("estoque_minimo")) & " "
            End If
            If IsDBNull(MyDR("estoque_codfor")) Then
                .estoque_codfor = "0"
            Else
                .estoque_codfor = Trim(MyDR("estoque_codfor")) & " "
            End If
            If IsDBNull(MyDR("substmargem")) Then
                .SubstMargem = "0"
            Else
                .SubstMargem = Trim(MyDR("substmargem")) & " "
            End If
            If IsDBNull(MyDR("IcmsSubsttrib")) Then
                .IcmsSubsTTrib = 0
            Else
                ' FormatNumber rounds to two decimals using the current regional settings, so 18
                ' becomes "18,00" under a Brazilian culture.
                .IcmsSubsTTrib = FormatNumber(MyDR("IcmsSubsttrib"), 2)
            End If

            If IsDBNull(MyDR("ncm")) Then
                .NCM = " "
            Else
                .NCM = Trim(MyDR("ncm"))
            End If
            ' When cfop is null, it is not assigned at all and keeps whatever default value
            ' Model.Produtos gives it.
            If Not IsDBNull(MyDR("cfop")) Then .cfop = Trim(MyDR("cfop"))
            If IsDBNull(MyDR("IcmsBaseCalc")) Then
                .IcmsBaseCalc = 0
            Else
                .IcmsBaseCalc = FormatNumber(MyDR("IcmsBaseCalc"), 2)
            End If
            If IsDBNull(MyDR("sittributária")) Then
                .SitTributária = "0"
            Else
                .SitTributária = Trim(MyDR("sittributária"))
            End If
            If IsDBNull(MyDR("estoque_figura")) Then
                .estoque_figura = " "
            Else
                .estoque_figura = Trim(MyDR("estoque_figura"))
            End If
            If IsDBNull(MyDR("estoque_ativo")) Then
                ' Null flags for active and commission default to False.
                .estoque_ativo = False
            Else
                .estoque_ativo = MyDR("estoque_ativo")
            End If
            If IsDBNull(MyDR("comissionar")) Then
                .comissionar = False
            Else
                .comissionar = MyDR("comissionar")
            End If

            If IsDBNull(MyDR("estoque_linha")) Then
                .estoque_linha = "0"
            Else
                .estoque_linha = Trim(MyDR("estoque_linha"))

            End If
            If IsDBNull(MyDR("estoque_setor")) Then
                .estoque_setor = "0"
            Else
                .estoque_setor = Trim(MyDR("estoque_setor"))
            End If
            If IsDBNull(MyDR("estoque_marca")) Then
                .estoque_marca = "0"
            Else
                .estoque_marca = Trim(MyDR("estoque_marca"))
            End If
            If IsDBNull(MyDR("estoque_unidade")) Then
                .estoque_unidade = "0"
            Else
                .estoque_unidade = Trim(MyDR("estoque_unidade"))
            End If
            If IsDBNull(MyDR("estoque_local")) Then
                .estoque_local = "0"
            Else
                .estoque_local = Trim(MyDR("estoque_local"))
            End If
            If IsDBNull(MyDR("moeda")) Then
                .Moeda = 0
            Else
                .Moeda = Trim(MyDR("moeda"))
            End If
            If IsDBNull(MyDR("tipoproduto")) Then
                .TipoProduto = "0"
            Else
                .TipoProduto = Trim(MyDR("tipoproduto"))
            End If

            If IsDBNull(MyDR("estoque_clafiscal")) Then
                .estoque_clafiscal = "0"
            Else
                .estoque_clafiscal = Trim(MyDR("estoque_clafiscal"))
            End If
            If IsDBNull(MyDR("estoque_ultdata")) Then
                .estoque_ultdata = Nothing
            Else
                .estoque_ultdata = MyDR("estoque_ultdata")
            End If
            If IsDBNull(MyDR("PerComissao")) Then
                .PerComissao = 0
            Else
                .PerComissao = MyDR("PerComissao")
            End If
            If IsDBNull(MyDR("Tributo")) Then
                .Tributo = 0
            Else
                .Tributo = MyDR("Tributo")
            End If
            If IsDBNull(MyDR("TributoST")) Then
                .TributoST = 0
            Else
                .TributoST = MyDR("TributoST")
            End If
            If IsDBNull(MyDR("cest")) Then
                .Cest = ""
            Else
                .Cest = MyDR("cest")
            End If
            If IsDBNull(MyDR("pacote")) Then
                .pacote = 0
            Else
                .pacote = MyDR("pacote")
            End If
            ' The four IBS columns fall back to fixed strings when null. The rates use a comma as
            ' decimal separator, "0,10" and "0,90", which matches culture-dependent parsing with a
            ' comma separator.
            If IsDBNull(MyDR("IBS_CST")) Then
                .IBS_CST = "000"
            Else
                .IBS_CST = MyDR("IBS_CST")
            End If
            If IsDBNull(MyDR("IBS_cClassTrib")) Then
                .IBS_cClassTrib = "000001"
            Else
                .IBS_cClassTrib = MyDR("IBS_cClassTrib")
            End If
            If IsDBNull(MyDR("IBS_aliqIBS")) Then
                .IBS_aliqIBS = "0,10" ' valor default
            Else
                .IBS_aliqIBS = MyDR("IBS_aliqIBS")
            End If
            If IsDBNull(MyDR("IBS_aliqCBS")) Then
                .IBS_aliqCBS = "0,90" ' valor default
            Else
                .IBS_aliqCBS = MyDR("IBS_aliqCBS")
            End If

            ' A null CBenef becomes an empty string, matching how cest is handled.
            If Not IsDBNull(MyDR("CBenef")) Then .CBenef = MyDR("CBenef") Else .CBenef = ""


        End With
        Return Produto
    End Function
    ''' <summary>
    ''' Reads only the ncm column from the current row, without a DBNull check. The query that feeds
    ''' it already excludes null and empty codes.
    ''' </summary>
    Private Function AtualizaCamposNCM()

        Dim registroNcm As New Model.NCM
        With registroNcm
            .ncm = MyDR("ncm")

        End With
        Return registroNcm
    End Function
End Class
End Namespace
