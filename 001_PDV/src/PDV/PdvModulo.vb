' Holds the shared state and helpers of a point-of-sale program. Module-level fields keep the
' current company, invoice, customer, product and item objects, OLE DB connection strings, and
' working values that other code writes and reads between calls. String helpers keep only digits,
' swap decimal marks, check CPF, CNPJ and EAN-13 check digits, reorder ten-character dates and
' accept two-letter state codes. ConferirSaldo, VerificarPróximaNota and VerificarUltimaNota query
' the database through non-local command and reader variables, then return a balance or set
' ws_nota and ws_erro. ExportaSimplesINI loads an invoice with its items and products, reads many
' settings through Fu_le_Meuini, and writes a key=value text file for a model 65 note, using the
' Cliente and Endereço fields as they already stand.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Namespace Pdv
Module PdvModulo

    ''' <summary>
    ''' Each Model object is paired with a BLL object whose query methods return a filled Model
    ''' instance. ExportaSimplesINI replaces Empresa, Fatura, Estado, ListaItensNota and Produto
    ''' this way, so their contents change whenever an export runs.
    ''' </summary>
    Public Empresa As New Pdv.Model.Empresa
    Public OEmpresa As New Pdv.BLL.Empresa
    Public PathSistema As String
    Public Pathempresa As String
    ''' <summary>
    ''' Format pattern that ExportaSimplesINI uses for unit price and item total; changing it
    ''' changes how many decimals those keys carry.
    ''' </summary>
    Public Decimais As String = "0.00"

    Public ResultSenha As String
    Public TipoDataSql As String

    Public EmpresaRemetente As String
    Public ws_pathCfe As String

    Public Cantina As Boolean
    Public Saldo As Decimal

    Public msg As String

    ''' <summary>
    ''' ExportaSimplesINI overwrites IndPres with "1", IdDest with "1", IndFinal with "1" and
    ''' IndIEDest with "9" on every call, so values set elsewhere do not survive an export.
    ''' </summary>
    Public IndPres As String

    Public IdDest As String

    Public IndFinal As String
    Public IndIEDest As String

    ''' <summary>
    ''' Filled by ExportaSimplesINI from the Produtos section. When the pis key is empty both become
    ''' 0; otherwise both are converted from the pis and cofins text, so a non-numeric setting
    ''' throws at that point.
    ''' </summary>
    Public PercPis As Decimal
    Public PercCofins As Decimal

    ''' <summary>
    ''' Assigned only when the RPA setting is non-empty, so an empty setting leaves the value from
    ''' an earlier call in place.
    ''' </summary>
    Public ws_percRpa As Decimal


    ''' <summary>
    ''' Walks the string one character at a time and joins those that IsNumeric accepts, so
    ''' "12.345-67" gives "1234567". It has no declared return type, so it returns Object. When no
    ''' character qualifies, j is never assigned and the result is Nothing rather than an empty
    ''' string.
    ''' </summary>
    Public Function RetornaNúmero(ByVal Campo As String)

        Dim j As String, i As Integer

        For i = 1 To Len(Campo)
            If IsNumeric(Mid(Campo, i, 1)) Then
                j = j & Mid(Campo, i, 1)
            End If
        Next
        Return j

    End Function

    ''' <summary>
    ''' EAN-13 check. The first 12 digits are weighted 1,3,1,3… and the check digit is what brings
    ''' the sum up to the next multiple of ten. Returns the text "True" or "False", which callers
    ''' use as a Boolean. A 12-digit code is checked with a leading 0, and a 14-digit one weighs its
    ''' first digit 3 and checks the other 13. Each of the first 12 characters must be a digit, or
    ''' the multiplications throw.
    ''' </summary>
    Function Ean13(ByVal NUM As String) As String


        Dim C1 As Integer
        If NUM.Length = 12 Then NUM = "0" & NUM
        If NUM.Length = 14 Then
            C1 = Mid(NUM, 1, 1) * 3
            NUM = Mid(NUM, 2)
        End If

        C1 = (Mid(NUM, 1, 1) * 1) + C1
        C1 = (Mid(NUM, 2, 1) * 3) + C1
        C1 = (Mid(NUM, 3, 1) * 1) + C1
        C1 = (Mid(NUM, 4, 1) * 3) + C1
        C1 = (Mid(NUM, 5, 1) * 1) + C1
        C1 = (Mid(NUM, 6, 1) * 3) + C1
        C1 = (Mid(NUM, 7, 1) * 1) + C1
        C1 = (Mid(NUM, 8, 1) * 3) + C1
        C1 = (Mid(NUM, 9, 1) * 1) + C1
        C1 = (Mid(NUM, 10, 1) * 3) + C1
        C1 = (Mid(NUM, 11, 1) * 1) + C1
        C1 = (Mid(NUM, 12, 1) * 3) + C1
        Dim C2 As Integer
        Dim CHK_DIG As Integer
        Dim V_CHK_DIG As Integer
        ' Counts down in tens from 300 until the gap to C1 is 10 or less; a gap of exactly 10
        ' means the sum is already a multiple of ten, so the digit is 0. Example: 590123412345
        ' weighs to 83, and 90 − 83 = 7, so 5901234123457 passes. Twelve weighted digits never
        ' exceed 216 (243 with a 14-digit code's first digit), so starting at 300 always leaves room.
        For C2 = 300 To 10 Step -10

            '----------- Se o resultado for 10, será 0

            CHK_DIG = C2 - C1
            If CHK_DIG = 10 Then
                CHK_DIG = 0
                Exit For

                '------------- A partir deste ponto o CHK-DIG Contém o DV válido

            ElseIf CHK_DIG < 10 Then
                Exit For
            End If
        Next
        ' After the 12-digit padding or the 14-digit trim, a well-formed code has 13 characters
        ' and the 13th is the check digit. If some other length remains, V_CHK_DIG stays 0, and
        ' the code passes only when the computed digit is 0.
        If NUM.Length = 13 Then
            V_CHK_DIG = Mid(NUM, 13, 1)
        ElseIf NUM.Length = 12 Then
            V_CHK_DIG = Mid(NUM, 12, 1)
        End If
        ' Str renders both integers the same way, with a leading space for non-negative values, so
        ' the text comparison matches equal digits.
        If Str(V_CHK_DIG) <> Str(CHK_DIG) Then
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Removes every "." and turns every "," into ".", so a comma-decimal "1.234,50" becomes
    ''' "1234.50". The input must use a comma as its decimal mark: a dot-decimal "12.50" comes out
    ''' as "1250". Callers pass Format output, so the result depends on the system's culture
    ''' settings.
    ''' </summary>
    Public Function TrocaPontoVirgula(ByVal texto As String)
        Dim j As String = "", i As Integer


        ' The exact text "0,00" skips the loop and reaches End Function without a Return. The
        ' Object result is then Nothing, and a caller that concatenates it writes an empty value.
        ' Inputs such as "0,0000" or "0.00" still go through the loop.
        If texto <> "0,00" Then
            For i = 1 To Len(texto)
                If Mid(texto, i, 1) = "," Then
                    j = j + "."
                ElseIf Mid(texto, i, 1) <> "." Then
                    j = j + Mid(texto, i, 1)
                End If
            Next
            Return j
        End If

    End Function

    ''' <summary>
    ''' Checks the two CNPJ check digits and returns -1 (the numeric value of True) when they match,
    ''' 0 otherwise. Example: 11.222.333/0001-81 strips to 11222333000181. The first pass weights
    ''' the first 12 digits to 102, and 1020 Mod 11 is 8. The second pass weights them to 104, adds
    ''' 2 × 8 to reach 120, and 1200 Mod 11 is 1. "81" equals the last two digits, so the result is
    ''' -1.
    ''' </summary>
    Public Function testacgc(ByVal cgc As String) As Integer
        Dim d_cgc As String
        Dim Cgc1 As Integer


        d_cgc = ""
        ' Only the first 20 characters are scanned, which covers a fully punctuated 18-character
        ' CNPJ. Mid past the end returns an empty string, which IsNumeric rejects.
        For Cgc1 = 1 To 20
            If IsNumeric(Mid(cgc, Cgc1, 1)) Then d_cgc = d_cgc & Mid(cgc, Cgc1, 1)
        Next
        cgc = d_cgc
        ' The base is the first 12 digits and the expected check digits are the last two. With
        ' fewer than 14 digits, Val turns each missing base position into 0, and the last two
        ' digits are still compared against the computed pair.
        Dim cgc_1 As String = Left(cgc, 12)
        Dim cgc_2 As String = Right(cgc, 2)
        Dim cgc_3 As Double
        Dim cgc_4 As Integer
        Dim cgc_5 As Integer
        Dim cgc_6 As Integer
        Dim cgc_aux As String

        ' Each character of this string is the weight for the digit in the same position during
        ' the first pass.
        Dim cgc_verifica As String = "543298765432"
        cgc_aux = "" : cgc_4 = 1
        Do While True
            cgc_3 = 0 : cgc_5 = 1
            Do While True
                cgc_3 = cgc_3 + Val(Mid(cgc_1, cgc_5, 1)) * Val(Mid(cgc_verifica, cgc_5, 1))
                cgc_5 = cgc_5 + 1
                If cgc_5 > 12 Then
                    Exit Do
                End If
            Loop
            ' Only the second pass folds in the first computed digit, weighted 2; that digit is
            ' still held in cgc_6 from the first pass.
            If cgc_4 = 2 Then cgc_3 = cgc_3 + (2 * cgc_6)
            ' Multiplying by 10 before Mod 11 yields the check digit directly. A result of 10
            ' counts as 0.
            cgc_6 = (cgc_3 * 10) Mod 11
            If cgc_6 = 10 Then cgc_6 = 0
            cgc_aux = cgc_aux & Trim(Str(cgc_6))
            ' Second-pass weights, applied after the first digit has been appended to cgc_aux.
            cgc_verifica = "654329876543"
            cgc_4 = cgc_4 + 1
            If cgc_4 > 2 Then Exit Do
        Loop
        ' cgc_aux is compared as text, so both digits must match and in order.
        If cgc_aux <> cgc_2 Then
            Return 0
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Checks the two CPF check digits and returns -1 when both match, 0 otherwise. Example:
    ''' 111.444.777-35 strips to 11144477735. The first nine digits weighted 10 down to 2 sum to
    ''' 162, and 1620 leaves remainder 3 against 11, so the first digit is 3. Weighted 11 down to 3
    ''' they sum to 198; adding 3 × 2 gives 204, and 2040 leaves remainder 5, matching "35".
    ''' </summary>
    Public Function testacpf(ByVal cpf As String) As Integer
        Dim d_cpf As String
        Dim cpf1 As Integer


        ' This length test runs on the trimmed raw text before punctuation is removed, so an
        ' 11-character string with punctuation passes it while holding only nine digits.
        If Len(Trim(cpf)) < 11 Then
            Return (0)
        End If
        d_cpf = ""
        For cpf1 = 1 To 20
            If IsNumeric(Mid(cpf, cpf1, 1)) Then d_cpf = d_cpf & Mid(cpf, cpf1, 1)
        Next
        cpf = d_cpf
        Dim cpf2 As Integer
        Dim cpf_11 As Double
        Dim cpf_13 As Integer
        Dim cpf_14 As Integer
        Dim cpf_cmp As Integer
        Dim cpf_aux As Integer = 0
        Dim cpf_cmp_1 As Integer = 0

        ' When fewer than 10 digits remain after stripping, this slice is empty and CInt throws;
        ' no handler in this function catches it.
        cpf_cmp = CInt(Mid(cpf, 10, 2))
        ' cpf_14 - cpf2 gives weights 10 down to 2 for digits 1 to 9.
        cpf_14 = 11 : cpf2 = 1
        Do While True
            cpf_cmp_1 = Mid(cpf, cpf2, 1) * (cpf_14 - cpf2)
            cpf_aux += cpf_cmp_1
            cpf2 += 1
            If cpf2 > 9 Then Exit Do
        Loop

        cpf_13 = cpf_aux * 10

        Dim cpf_12 As Integer
        Dim cpf_15 As Integer
        ' The remainder is built from the division: cpf_13 minus 11 times the integer quotient. A
        ' remainder of 10 becomes 0.
        cpf_11 = cpf_13 / 11
        cpf_11 = cpf_13 - (Int(cpf_11) * 11)
        cpf_12 = CInt(cpf_11)
        If cpf_11 = 10 Then cpf_12 = 0
        ' Raising cpf_14 to 12 shifts the weights to 11 down to 3.
        cpf_14 = 12
        cpf_aux = 0 : cpf2 = 1
        Do While True
            cpf_cmp_1 = Mid(cpf, cpf2, 1) * (cpf_14 - cpf2)
            cpf_aux = cpf_aux + cpf_cmp_1
            cpf2 = cpf2 + 1
            If cpf2 > 9 Then Exit Do
        Loop
        ' The first computed check digit joins the second sum with weight 2, standing in for the
        ' tenth position.
        cpf_cmp_1 = cpf_12 * 2
        cpf_aux = cpf_aux + cpf_cmp_1
        cpf_15 = cpf_aux * 10
        cpf_11 = cpf_15 / 11
        cpf_11 = cpf_15 - (Int(cpf_11) * 11)
        cpf_13 = CInt(cpf_11)
        If cpf_11 = 10 Then cpf_13 = 0
        ' Val reads the tenth and eleventh digits for comparison; a mismatch on either returns 0.
        If Val(Mid(cpf, 10, 1)) <> cpf_12 Then
            Return 0
        End If
        If Val(Mid(cpf, 11, 1)) <> cpf_13 Then
            Return 0
        End If
        Return -1

    End Function
    ''' <summary>
    ''' Trims, then keeps only the characters IsNumeric accepts. Unlike RetornaNúmero, the result
    ''' starts as an empty string, so input with no digits returns "" rather than Nothing.
    ''' ExportaSimplesINI uses it for the issuer's phone and the buyer's document.
    ''' </summary>
    Public Function EliminaPontoseBarras(ByVal texto As String) As String
        Dim j As String, i As Integer, txt As String
        txt = Trim(texto)
        texto = ""
        For i = 1 To Len(txt)
            If IsNumeric(Mid(txt, i, 1)) Then
                texto = texto & Mid(txt, i, 1)
            End If
        Next
        Return texto
    End Function
    ''' <summary>
    ''' Inserts punctuation by position into a 14-digit string, so "11222333000181" becomes
    ''' "11.222.333/0001-81". Shorter input keeps all the separators around empty or short slices,
    ''' since Mid past the end yields "".
    ''' </summary>
    Public Function FormataCNPJ(ByVal CNPJ As String) As String
        Dim J As String
        J = Mid(CNPJ, 1, 2) & "." & Mid(CNPJ, 3, 3) & "." & Mid(CNPJ, 6, 3) & "/" & Mid(CNPJ, 9, 4) & "-" & Mid(CNPJ, 13, 2)
        Return J
    End Function
    ''' <summary>
    ''' Inserts punctuation by position into an 11-digit string, so "11144477735" becomes
    ''' "111.444.777-35".
    ''' </summary>
    Public Function FormataCPF(ByVal CPF As String) As String
        Dim J As String
        J = Mid(CPF, 1, 3) & "." & Mid(CPF, 4, 3) & "." & Mid(CPF, 7, 3) & "-" & Mid(CPF, 10, 2)
        Return J
    End Function

    ''' <summary>
    ''' Chooses the layout by length. Nine characters split 5-4 and eight characters split 4-4. Any
    ''' other length is read as a two-digit area code followed by 4 and 4 characters, so
    ''' "1134567890" becomes "(11)3456-7890"; characters after the tenth are not included.
    ''' </summary>
    Public Function FormataFone(ByVal Fone As String) As String
        Dim j As String, i As Integer
        If Len(Fone) = 9 Then
            j = Mid(Fone, 1, 5) & "-" & Mid(Fone, 6, 4)
        ElseIf Len(Fone) = 8 Then
            j = Mid(Fone, 1, 4) & "-" & Mid(Fone, 5, 4)
        Else
            j = "(" & Mid(Fone, 1, 2) & ")" & Mid(Fone, 3, 4) & "-" & Mid(Fone, 7, 4)
        End If

        Return j
    End Function
    ''' <summary>
    ''' Expects a ten-character date with two-digit fields at positions 1 and 4 and a four-digit
    ''' year at position 7. With TipoDataSql "101", "AB/CD/EFGH" becomes "EFGH/CD/AB". With "103" or
    ''' any other value, including an unset one, it becomes "EFGH/AB/CD". TipoDataSql must be set
    ''' before any call that needs the "101" order.
    ''' </summary>
    Public Function ConverteDataSQL(ByVal data As String)
        Select Case TipoDataSql
            Case "103"
                Return Mid(data, 7, 4) & "/" & Mid(data, 1, 2) & "/" & Mid(data, 4, 2)
            Case "101"
                Return Mid(data, 7, 4) & "/" & Mid(data, 4, 2) & "/" & Mid(data, 1, 2)
            Case Else
                Return Mid(data, 7, 4) & "/" & Mid(data, 1, 2) & "/" & Mid(data, 4, 2)
        End Select
    End Function
    ''' <summary>
    ''' Same positional reading as ConverteDataSQL but without the TipoDataSql switch: "AB/CD/EFGH"
    ''' always becomes "EFGH/CD/AB".
    ''' </summary>
    Public Function ConverteData(ByVal data As String)
        Return Mid(data, 7, 4) & "/" & Mid(data, 4, 2) & "/" & Mid(data, 1, 2)

    End Function
    ''' <summary>
    ''' Accepts only the 27 exact two-letter upper-case codes listed. The comparison is
    ''' case-sensitive and does not trim, so "sp" or "SP " returns False.
    ''' </summary>
    Public Function ValidaEstado(ByVal Estado As String) As Boolean
        Select Case Estado
            Case "AC"
                Return True
            Case "AL"
                Return True
            Case "AP"
                Return True
            Case "AM"
                Return True
            Case "BA"
                Return True
            Case "CE"
                Return True
            Case "DF"
                Return True
            Case "ES"
                Return True
            Case "GO"
                Return True
            Case "MA"
                Return True
            Case "MT"
                Return True
            Case "MS"
                Return True
            Case "MG"
                Return True
            Case "PA"
                Return True
            Case "PB"
                Return True
            Case "PR"
                Return True
            Case "PE"
                Return True
            Case "PI"
                Return True
            Case "RJ"
                Return True
            Case "RN"
                Return True
            Case "RS"
                Return True
            Case "RO"
                Return True
            Case "RR"
                Return True
            Case "SC"
                Return True
            Case "SP"
                Return True
            Case "SE"
                Return True
            Case "TO"
                Return True
            Case Else
                Return False
        End Select
    End Function
    Public UltimoValor As Decimal
    Public Mensagem As String
    Public ArquivoImp As String
    Public TipoTerminal As String
    ''' <summary>
    ''' These lists are declared without New, so they are Nothing until some other code assigns
    ''' them.
    ''' </summary>
    Public PedidosEmComandas As List(Of Double)
    Public ListaDeComandas As List(Of String)

    Public Receber As Boolean
    Public TotalDoPedido As Decimal
    Public QtePedido As Decimal
    Public ValidaSenha As Boolean
    Public UtilizarComanda As Boolean
    Public PróximaComanda As Integer

    Public ws_codcli As Integer

    Public PorcentagemMaximoDescontoINI As String

    ' ADICIONAIS SAT
    Public NomeArquivoSat As String
    Public NomeArquivoSatCancel As String

    ''' <summary>
    ''' Field initializers run once, when the module is first used, so these strings capture
    ''' PastaSistema, NomeDoBancodeDados and App_Path() at that moment; changing those values later
    ''' does not rebuild them. The Jet 4.0 OLE DB provider loads only in a 32-bit process.
    ''' </summary>
    Public ConnectionStringImposto As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "\Imposto.mdb;User Id=admin;Password=;"

    ''' <summary>
    ''' ConnectionString, ConnectionString2, ConnectionStringOFF and ConnectionStringSaldo are built
    ''' from identical text, so they all reach the same file. File names such as "sat.mdb" are
    ''' appended without a separator, so PastaSistema must already end with one.
    ''' </summary>
    Public ConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & NomeDoBancodeDados & ";User Id=admin;Password=;"
    Public ConnectionString2 As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & NomeDoBancodeDados & ";User Id=admin;Password=;"
    Public ConnectionStringOFF As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & NomeDoBancodeDados & ";User Id=admin;Password=;"
    Public ConnectionStringSAT As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "sat.mdb" & ";User Id=admin;Password=;"
    Public ConnectionStringSaldo As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & NomeDoBancodeDados & ";User Id=admin;Password=;"
    ''' <summary>
    ''' The company database is located through App_Path() rather than PastaSistema.
    ''' </summary>
    Public ConnectionStringEmpresa As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & App_Path() & "empresa.mdb" & ";User Id=admin;Password=;"
    Public ConnectionStringMovto As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "movto01.mdb" & ";User Id=admin;Password=;"
    Public ConnectionStringEstoque As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "estoque01.mdb" & ";User Id=admin;Password=;"
    Public ConnectionStringReceber As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "Receber01.mdb" & ";User Id=admin;Password=;"
    Public ConnectionStringNFe As String = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & PastaSistema & "Nfe01.mdb" & ";User Id=admin;Password=;"
    ''' <summary>
    ''' Declared without New; no code in this module opens or assigns these connections or readers.
    ''' </summary>
    Public ConexaoGarmevio As OleDbConnection
    Public ConexaoSQL As OleDbConnection
    Public ConexaoEstoque As OleDbConnection
    Public ConexaoMovto As OleDbConnection
    Public ConexaoReceb As OleDbConnection
    Public ConexaoImposto As OleDbConnection
    Public MyDrMovto As OleDbDataReader
    Public MyDrregistros As OleDbDataReader
    Public MyDrEndereço As OleDbDataReader
    Public MyDrEmpresa As OleDbDataReader
    Public SqlSelecao As String
    Public MyDrPagto As OleDbDataReader
    Public MyDRClickRecebimento As OleDbDataReader

    Public NomeDaEmpresa As String
    Public NomeDoUsuário As String
    Public CodigoDoUsuario1 As String
    Public AtualizaPedido As String


    ''' <summary>
    ''' Returns the customer's balance: the sum of credito in creditos minus the sum of Valor × qtde
    ''' in vendas, for the same a_rgm. Each sum runs in its own Try with a fresh connection. If one
    ''' fails, it shows a message and leaves that part at 0, while the other still counts. Sql,
    ''' conexaoCantina, cmd and MyDR are not local, so each call overwrites whatever they held.
    ''' </summary>
    Public Function ConferirSaldo(ByVal cliente As Double) As Decimal
        Dim creditoVirtual As Decimal = 0
        Dim VendasVirtual As Decimal = 0
        Try
            ' The customer number is concatenated into the SQL text as a Double; a whole number
            ' prints without a decimal mark.
            Sql = " Select sum(credito) as creditos from creditos where a_rgm =  " & cliente
            conexaoCantina = New OleDbConnection(ConnectionStringSaldo)
            If conexaoCantina.State = ConnectionState.Closed Then
                conexaoCantina.Open()
            End If
            cmd = New OleDbCommand(Sql, conexaoCantina)
            MyDR = cmd.ExecuteReader
            If MyDR.Read Then
                ' SUM over no matching rows returns NULL, which is read as 0.
                If IsDBNull(MyDR("creditos")) Then
                    creditoVirtual = 0
                Else
                    creditoVirtual = MyDR("creditos")
                End If
            End If
            ' On success the reader is closed here; the Finally block then closes the connection,
            ' even when Open or the query throws.
            MyDR.Close()
        Catch erro As Exception
            MsgBox("Erro verificando credito on line. " & erro.Message)
        Finally
            If conexaoCantina IsNot Nothing Then conexaoCantina.Close()
        End Try
        Try
            Sql = " Select   sum(Valor * qtde) as vendas from vendas where a_rgm =  " & cliente
            conexaoCantina = New OleDbConnection(ConnectionStringSaldo)
            If conexaoCantina.State = ConnectionState.Closed Then
                conexaoCantina.Open()
            End If
            cmd = New OleDbCommand(Sql, conexaoCantina)
            MyDR = cmd.ExecuteReader
            If MyDR.Read Then
                If IsDBNull(MyDR("vendas")) Then
                    VendasVirtual = 0
                Else
                    VendasVirtual = MyDR("vendas")
                End If
            End If
            MyDR.Close()
        Catch erro As Exception
            MsgBox("Erro verificando vendas. " & erro.Message)
        Finally
            If conexaoCantina IsNot Nothing Then conexaoCantina.Close()
        End Try
        ' Example: credits of 120.00 and sales rows of 2 × 15.00 and 1 × 30.00 give 120.00 − 60.00
        ' = 60.00. A customer with no rows in either table gets 0.
        Return creditoVirtual - VendasVirtual
    End Function

    Public ContaRegistros As Integer
    Public ponteiro As Integer
    Public ws_DescontoTotal As Decimal

    Public ws_DataRetira As Date
    Public ws_ECFCOO As String
    Public ws_CodDocumento As String


    Public WS_PARCELAS As Integer
    Public ws_tela As String
    Public ws_DataEmissão As String
    Public ws_DataSaída As String
    Public Obs As String

    Public ws_ObsIcmsRed As String

    Public NomeArquivo As String
    Public chave As String
    Public NumeroDaNOta As Double
    Public Contingencia As Boolean

    Public Fatura As New Pdv.Model.Fatura
    Public OFatura As New Pdv.BLL.Fatura
    Public Regra As New Pdv.Model.Regras
    Public ORegra As New Pdv.BLL.Regras
    Public Cliente As New Pdv.Model.Clientes
    Public OCliente As New Pdv.BLL.Clientes
    Public Endereço As New Pdv.Model.Endereços
    Public Oendereço As New Pdv.BLL.Endereços
    Public Estado As New Pdv.Model.Estados
    Public oEstados As New Pdv.BLL.Estados
    Public ORegras As New Pdv.BLL.Regras
    Public Regras As New List(Of Pdv.Model.Regras)
    Public Natureza As New Pdv.Model.Natureza
    Public oNatureza As New Pdv.BLL.Natureza
    Public ItensDaNota As New Pdv.Model.ItensNota
    Public OItensDaNota As New Pdv.BLL.ItensNota
    Public ListaItensNota As New List(Of Pdv.Model.ItensNota)
    Public Produto As New Pdv.Model.Produtos
    Public OProduto As New Pdv.BLL.Produtos

    Public Clafiscal As New Pdv.Model.Clafiscal
    Public OClafiscal As New Pdv.BLL.Clafiscal
    ''' <summary>
    ''' Sets ws_nota to the number after the one held in the first eight characters of
    ''' status.NúmeroConsumo, zero-padded to eight digits. It sets ws_erro to "0" on success, or "1"
    ''' when no row exists or the read throws. Conexao, MySql, cmd and MyDR are not local to this
    ''' Sub.
    ''' </summary>
    Public Sub VerificarPróximaNota()
        ws_erro = "0"
        Conexao = New OleDbConnection(ConnectionString)
        MySql = "select NúmeroConsumo  from status "
        cmd = New OleDbCommand(MySql, Conexao)
        Try
            cmd.Connection.Open()
            ' CloseConnection ties the connection to the reader. The reader is never closed here,
            ' so the Finally block closes the connection instead.
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.Read Then
                ' Example: a stored "00000041" reads as 41, plus 1 gives 42, formatted as
                ' "00000042". If the first eight characters are not numeric, CDbl throws and
                ' control goes to the Catch.
                ws_nota = CStr(Format(CDbl(Mid(MyDR("NúmeroConsumo").ToString, 1, 8)) + 1, "00000000"))
            Else
                MsgBox("Erro Durante Leitura da Tabela Fatura.", MsgBoxStyle.Critical)
                ws_erro = "1"
            End If
            ' Exit Sub inside Try still runs the Finally block.
            Exit Sub
        Catch ex As Exception
            MsgBox("Erro Durante Leitura da Tabela Fatura: " & Err.Description, MsgBoxStyle.Critical)
            ws_erro = "1"
            Exit Sub
        Finally
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Sets ws_nota to one past the highest número among fatura rows whose natureza is 'NFC-e',
    ''' zero-padded to eight digits, and also stores that number in NumeroDaNOta. Unlike
    ''' VerificarPróximaNota, it never sets ws_erro, so on failure callers get only the message box.
    ''' </summary>
    Public Sub VerificarUltimaNota()

        Conexao = New OleDbConnection(ConnectionString)
        If Conexao.State = ConnectionState.Closed Then
            ' Open runs before the Try, so a failure to open propagates to the caller instead of
            ' showing the message.
            Conexao.Open()
        End If
        ' Both branches build the same query, so TipoBcoDados does not change the result.
        If ModuloGeral.TipoBcoDados = "SQL" Then
            MySql = "select max(número) as UltimaNota from fatura where natureza ='NFC-e' "
        Else
            MySql = "select max(número) as UltimaNota from fatura where natureza ='NFC-e' "
        End If
        Try
            cmd = New OleDbCommand(MySql, Conexao)
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.Read Then
                ' MAX over no matching rows is NULL, so the first note becomes "00000001".
                If IsDBNull(MyDR("UltimaNota")) Then
                    ws_nota = Format(1, "00000000")
                Else
                    ' Example: a highest stored número of 41 gives NumeroDaNOta 42 and ws_nota
                    ' "00000042".
                    NumeroDaNOta = MyDR("UltimaNota") + 1
                    ws_nota = CStr(NumeroDaNOta.ToString("00000000"))
                End If
            Else
                MsgBox("Erro Durante Leitura da Tabela Fatura.", MsgBoxStyle.Critical)
            End If
            MyDR.Close()
            Exit Sub
        Catch ex As Exception
            MsgBox("Erro Durante Leitura da Tabela Fatura: " & Err.Description, MsgBoxStyle.Critical)
            Exit Sub
        Finally
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Builds the whole note as key=value text in ws_linha, section by section, then writes it to
    ''' disk. The invoice NúmeroDaNota is looked up with its items. Each item's product must exist
    ''' and have an NCM, or the function shows a message and exits without writing. Settings come
    ''' from Fu_le_Meuini by section and key, and many are read again for each item. Cliente,
    ''' Endereço and ws_cpf are used as they stand and are never loaded here, so callers must fill
    ''' them first. The function returns no value; callers see the outcome through ws_erro and the
    ''' written file.
    ''' </summary>
    Public Function ExportaSimplesINI(ByVal NúmeroDaNota As String)

        Dim SerieDaNota As Integer
        Dim ws_pis As String
        Dim ws_cofins As String
        Dim msgSimbolos As String
        Dim ws_homologação As String

        Dim WS_VERSAOprocesso As String
        Dim ws_versao As String
        Dim nNaturezaDaOperação As Integer

        Dim CódigoDeVenda As Integer = 1
        Dim s As String
        Dim ws_indpag As String
        Dim ws_indicador As String
        Dim ws_fone As String
        Dim ws_InscrEstadualEstado As String
        Dim ws_DescontoTotal As Decimal
        ' Empresa is loaded from CódigoDaEmpresa. Fatura must be found before anything else, and
        ' its TotalNota later feeds vNF and vPag.
        Empresa = OEmpresa.ConsultarEmpresaPorCódigo(CódigoDaEmpresa)
        Fatura = OFatura.ConsultarFaturaPorNúmero(NúmeroDaNota)
        If Fatura Is Nothing Then
            MsgBox("Nota Fiscal Não Localizada.", MsgBoxStyle.Critical)
            Exit Function
        End If
        ' A zero TotalNota falls back to TotalProdutos before any text is built.
        If Fatura.TotalNota = 0 Then
            Fatura.TotalNota = Fatura.TotalProdutos
        End If

        ' A Nothing list stops the export; an empty list leaves every per-item section out.
        ListaItensNota = OItensDaNota.ConsultarItensNota(NúmeroDaNota, s)
        If ListaItensNota Is Nothing Then
            MsgBox("Erro Durante Leitura dos Itens da Nota.")
            Exit Function
        End If
        Estado = oEstados.ConsultarEstadoPorsigla(Fatura.Estado)
        WS_Opção = ""
        ' The series setting is converted to Integer, so non-numeric text throws; an empty setting
        ' gives series 1.
        If Fu_le_Meuini("notafiscal", "SerieNfe", 10).Trim <> "" Then
            SerieDaNota = Fu_le_Meuini("notafiscal", "SerieNfe", 10).Trim
        Else
            SerieDaNota = 1
        End If

        IndPres = "1"

        ws_InscrEstadualEstado = Estado.IEST.Trim
        ws_homologação = Fu_le_Meuini("notafiscal", "Homologacao", 3)
        ws_homologação = UCase(Trim(ws_homologação))

        IdDest = "1"
        IndFinal = "1"
        s = "1" '  saida
        IndIEDest = "9"

        '###############################################################
        'aliquotas de pis e cofins

        If Trim(Fu_le_Meuini("Produtos", "pis", 10)) <> "" Then
            ' The pis and cofins text converts to Decimal under the system culture. cofins is read
            ' only when pis is non-empty.
            PercPis = Trim(Fu_le_Meuini("Produtos", "pis", 10))
            PercCofins = Trim(Fu_le_Meuini("Produtos", "cofins", 10))
        Else
            PercPis = 0.00
            PercCofins = 0.0
        End If
        '#######################################################################
        ' rpa

        If (Trim(Fu_le_Meuini("NotaFiscal", "RPA", 5)) <> "") Then
            ws_percRpa = Fu_le_Meuini("NotaFiscal", "RPA", 5)
        End If
        '#######################################################################
        ' Processo de emissão
        ' 0 – emissão de NF-e com aplicativo do contribuinte;
        ' 1 – emissão de NF-e avulsa pelo Fisco;
        ' 2 – emissão de NF-e avulsa pelo contribuinte com seu certificado digital, através
        ' do site do Fisco;
        ' 3 – emissão NF-e pelo contribuinte com aplicativo fornecido pelo Fisco

        ' Finalidade da emissão da NF-e
        '1 – Normal – emissão normal;
        '2 – Complementar – para complementação de valor de uma NF-e normal;
        '3 – Ajuste – para ajustes no ICMS de uma NF-e;
        'VERSAO DO SISTEMA E VERSAO DO PROCESSO
        ws_versao = "4.00"
        WS_VERSAOprocesso = "2.0"
        Dim ws_cfop As String
        nNaturezaDaOperação = 1
        ws_DescontoTotal = Fatura.Desconto
        ' This CFOP, taken from the invoice's natureza, is replaced by each item's own cfop inside
        ' the loop.
        ws_cfop = Mid(RetornaNúmero(Fatura.Natureza), 1, 4)
        Dim ws_aliqIcms As Decimal
        ws_aliqIcms = Estado.icms
        ' Valor Líquido = Valor Bruto - Desconto
        Dim ws_vLiquido As Decimal
        ws_vLiquido = Format((Fatura.TotalProdutos + Fatura.ValorIpi + Fatura.IcmSubst + Fatura.Frete) - ws_DescontoTotal, "")

        Dim ws_categorias As String
        Dim ws_ibge As String
        If Not IsDBNull(Trim(Empresa.Ibge)) Then
            ws_ibge = Trim(Empresa.Ibge)
            ws_categorias = Mid(Empresa.Ibge, 1, 2)
        End If

        ws_DataEmissão = Mid(Fatura.Emissão, 7, 4) & "-" & Mid(Fatura.Emissão, 4, 2) & "-" & Mid(Fatura.Emissão, 1, 2) & "T" & TimeOfDay & "-0300"
        ws_DataSaída = Mid(Fatura.Saída, 7, 4) & "-" & Mid(Fatura.Saída, 4, 2) & "-" & Mid(Fatura.Saída, 1, 2) & "T" & TimeOfDay & "-0300"
        'Identificação da Nota Fiscal Eletrônica
        '--------------------------------------------

        ws_linha = "[infNFe]" & vbCrLf
        ' The line above assigns ws_linha rather than appending to it, so text left from an
        ' earlier call is discarded. Each later line appends one key=value pair or section header
        ' ending in vbCrLf.
        ws_linha = ws_linha & "versao =" & ws_versao & vbCrLf
        ws_linha = ws_linha & vbCrLf
        ws_linha = ws_linha & "[Identificacao]" & vbCrLf
        ws_linha = ws_linha & "natOp=" & "VENDA" & vbCrLf
        ws_linha = ws_linha & "indPag=" & (ws_indpag) & vbCrLf
        ws_linha = ws_linha & "Mod=65" & vbCrLf
        ' Both numbers come from characters 3 to 8 of NúmeroDaNota. Example: "00000042" gives the
        ' slice "000042", so nNF=42 and cNF=99000042.
        ws_linha = ws_linha & "nNF=" & Val(Mid(NúmeroDaNota, 3, 6)) & vbCrLf
        ws_linha = ws_linha & "cNF=" & "99" & Mid(NúmeroDaNota, 3, 6) & vbCrLf
        ws_linha = ws_linha & "serie=" & SerieDaNota & vbCrLf
        ' Now() is written in the system's default date-time format, so the text of these keys
        ' follows the culture settings.
        ws_linha = ws_linha & "Emissao=" & Now() & vbCrLf
        ws_linha = ws_linha & "dhEmi=" & Now() & vbCrLf
        ' Saida moves back two hours, to the day before when that crosses midnight.
        If Fu_le_Meuini("NotaFiscal", "Horasaida", 3) = "S" Then
            If Fu_le_Meuini("NotaFiscal", "AtrasarDuasHorasNaSaida", 3).Trim.ToUpper = "S" Then
                ws_linha = ws_linha & "Saida=" & Now.AddHours(-2) & vbCrLf
            Else
                ws_linha = ws_linha & "Saida=" & Today & " " & TimeOfDay & vbCrLf
            End If
        Else
            ws_linha = ws_linha & "Saida=" & Today & " " & TimeOfDay & vbCrLf
        End If
        ' tpNF takes s, which is set to "1" above.
        ws_linha = ws_linha & "tpNF=" & s & vbCrLf
        ws_linha = ws_linha & "idDest=" & IdDest & vbCrLf
        ' tpEmis is written here from nNaturezaDaOperação and again, a few lines below, as a fixed
        ' TpEmis=1; both carry 1 in this code.
        ws_linha = ws_linha & "tpEmis=" & nNaturezaDaOperação & vbCrLf
        ws_linha = ws_linha & "finNFe=" & CódigoDeVenda & vbCrLf
        ws_linha = ws_linha & "indFinal=" & IndFinal & vbCrLf
        ws_linha = ws_linha & "TpEmis=1" & vbCrLf
        ws_linha = ws_linha & "tpImp=4" & vbCrLf
        ws_linha = ws_linha & "indPres=1" & vbCrLf
        ws_linha = ws_linha & "modFrete=9" & vbCrLf
        ws_linha = ws_linha & "procEmi=0" & vbCrLf
        ws_linha = ws_linha & "verProc=" & WS_VERSAOprocesso & vbCrLf
        ws_linha = ws_linha & "dhCont=" & 0 & vbCrLf
        ws_linha = ws_linha & "xJust=" & vbCrLf
        ' A Homologacao setting of "S", after trimming and upper-casing, selects tpAmb 2; any
        ' other value, including an empty one, selects 1.
        If UCase(Trim(Fu_le_Meuini("notafiscal", "Homologacao", 3))) = "S" Then
            ws_linha = ws_linha & "tpAmb=" & "2" & vbCrLf
        Else
            ws_linha = ws_linha & "tpAmb=" & "1" & vbCrLf
        End If
        ' A Fatura.tipo of "S" writes tpNota 1; any other value writes 0.
        If UCase(Trim(Fatura.tipo)) = "S" Then

            ws_linha = ws_linha & "tpNota=" & "1" & vbCrLf
        Else
            ws_linha = ws_linha & "tpNota=" & "0" & vbCrLf
        End If
        '########################################################################################################################################
        ws_linha = ws_linha & "indIntermed=" & vbCrLf
        ws_linha = ws_linha & " " & vbCrLf
        ws_linha = ws_linha & "[emitente] " & vbCrLf
        '---------------------------------------------

        ws_linha = ws_linha & "CNPJCPF=" & Trim(Empresa.cgc) & vbCrLf
        ws_linha = ws_linha & "IE =" & Trim(Empresa.IEstadual) & vbCrLf
        ws_linha = ws_linha & "IEST =" & ws_InscrEstadualEstado & vbCrLf

        ws_linha = ws_linha & "IM=" & vbCrLf
        ws_linha = ws_linha & "CNAE =" & vbCrLf

        ws_linha = ws_linha & "xNome=" & Mid(Empresa.m, 1, 60) & vbCrLf
        ws_linha = ws_linha & "xFant=" & Empresa.Fantasia & vbCrLf
        ws_linha = ws_linha & "CRT=" & Empresa.Regime & vbCrLf
        ws_linha = ws_linha & "xLgr=" & SubstituiAcentos(Empresa.Endereço) & vbCrLf
        ws_linha = ws_linha & "nro=" & Trim(Empresa.Numero) & vbCrLf
        ws_linha = ws_linha & "xCpl =" & Empresa.EndEntrega & vbCrLf
        ws_linha = ws_linha & "xBairro=" & SubstituiAcentos(Empresa.Bairro) & vbCrLf
        ws_linha = ws_linha & "cMun=" & Empresa.Ibge & vbCrLf
        ws_linha = ws_linha & "xMun=" & SubstituiAcentos(Empresa.Cidade) & vbCrLf
        ws_linha = ws_linha & "UF =" & Empresa.Estado & vbCrLf
        ws_linha = ws_linha & "CEP =" & Empresa.Cep & vbCrLf
        ws_linha = ws_linha & "cPais = " & "1058" & vbCrLf
        ws_linha = ws_linha & "xPais = " & "BRASIL" & vbCrLf
        ' cMunFG repeats the company's Ibge code, and cUF takes the first two characters of that
        ' code.
        ws_linha = ws_linha & "cMunFG=" & Empresa.ibge & vbCrLf
        ws_linha = ws_linha & "cUF=" & Mid(Empresa.Ibge, 1, 2) & vbCrLf
        ws_linha = ws_linha & "fone =" & EliminaPontoseBarras(Empresa.Fone) & vbCrLf
        ws_linha = ws_linha & vbCrLf
        ' CPF NOTA FISCAL

        '---------------------------------------------
        ws_linha = ws_linha & "[destinatario]" & vbCrLf

        ' When IdDest is "3", the buyer's document goes into idEstrangeiro and CNPJCPF is left
        ' empty. Otherwise idEstrangeiro is empty and CNPJCPF is filled.
        If IdDest = "3" Then
            ws_linha = ws_linha & "idEstrangeiro =" & Mid(EliminaPontoseBarras(Trim(Cliente.CgcCpf)), 1, 14) & vbCrLf
            ws_linha = ws_linha & "CNPJCPF=" & "" & vbCrLf
        Else

            ws_linha = ws_linha & "idEstrangeiro =" & "" & vbCrLf
            ' A non-empty ws_cpf takes precedence over the customer record's document. The
            ' record's document is reduced to digits and cut to 14 characters.
            If ws_cpf.Trim <> "" Then
                ws_linha = ws_linha & "CNPJCPF=" & ws_cpf & vbCrLf ' cpf do consumidor
            Else
                ws_linha = ws_linha & "CNPJCPF=" & Mid(EliminaPontoseBarras(Trim(Cliente.CgcCpf)), 1, 14) & vbCrLf ' cpf do consumidor
            End If

        End If
        ws_linha = ws_linha & "xNome=" & Mid(SubstituiAcentos(Cliente.RazaoSocial), 1, 60) & vbCrLf
        ws_linha = ws_linha & "IndIEDest=9" & vbCrLf
        ws_linha = ws_linha & "IE =" & vbCrLf
        ws_linha = ws_linha & "ISUF=" & Trim(Mid(Cliente.suframa, 1, 9)) & vbCrLf
        ws_linha = ws_linha & "Email=" & Trim(Cliente.Email) & vbCrLf
        ' Address fields pass through SubstituiAcentos and are cut to 60 characters. nro falls
        ' back to "S/N" when the number is blank.
        ws_linha = ws_linha & "xLgr=" & Mid(Trim(SubstituiAcentos(Endereço.Rua)) & " ", 1, 60) & vbCrLf
        ws_linha = ws_linha & "nro=" & IIf(Trim(Endereço.Numero) = "", "S/N", Trim(Endereço.Numero)) & vbCrLf
        ws_linha = ws_linha & "xCpl =" & Mid(Trim(SubstituiAcentos(Endereço.Complemento) & " "), 1, 60) & vbCrLf
        ws_linha = ws_linha & "xBairro=" & Mid(Trim(SubstituiAcentos(Endereço.Bairro)), 1, 60) & vbCrLf
        ' For IdDest "3", the municipality, state and postal code are fixed exterior values, and
        ' the country code and name come from Endereço.CodMunicípio and Endereço.Complemento.
        If IdDest = "3" Then
            ws_linha = ws_linha & "cMun =" & "9999999" & vbCrLf
            ws_linha = ws_linha & "xMun=" & "EXTERIOR" & vbCrLf
            ws_linha = ws_linha & "UF=" & "EX" & vbCrLf
            ws_linha = ws_linha & "CEP =" & "00000000" & vbCrLf
            ws_linha = ws_linha & "cPais = " & Endereço.CodMunicípio & vbCrLf
            ws_linha = ws_linha & "xPais = " & Endereço.Complemento & vbCrLf
        Else
            ws_linha = ws_linha & "cMun =" & Trim(Endereço.CodMunicípio) & vbCrLf
            ws_linha = ws_linha & "xMun=" & Mid(Trim(SubstituiAcentos(Endereço.Cidade)), 1, 60) & vbCrLf
            ws_linha = ws_linha & "UF=" & UCase(Trim(Endereço.Estado)) & vbCrLf
            ws_linha = ws_linha & "CEP =" & RetornaNúmero(Trim(Endereço.CEP)) & vbCrLf
            ws_linha = ws_linha & "cPais = " & "1058" & vbCrLf
            ws_linha = ws_linha & "xPais = " & "BRASIL" & vbCrLf
        End If
        ws_linha = ws_linha & "fone =" & ws_fone & vbCrLf
        ws_linha = ws_linha & vbCrLf
        ' These totals start at zero on each call and are filled inside the item loop; some of
        ' them feed the [total] section and the additional-data text.
        Dim itens As Integer = 0
        Dim TotalProduto As Decimal = 0
        Dim ws_TotalBaseSubst As Decimal = 0.00
        Dim ws_TotalBase As Decimal = 0.00
        Dim ws_TotalBaseProprio As Decimal = 0.00
        Dim desconto As Decimal = 0.00
        Dim rateioFrete As Decimal = 0.00
        Dim RateioDespesas As Decimal = 0.00
        Dim vPercRpa As Decimal
        Dim VlrRedIcms As Decimal = 0
        Dim TotRedIcmsSt As Decimal
        Dim VBaseICms As Decimal = 0
        Dim SubTributaria As String
        Dim ws_cProd As String
        Dim ws_cEAN As String
        Dim var_tp As String = ""
        Dim vBaseOpPropria As Decimal = 0
        Dim vTotalICMSST As Decimal = 0.00

        Dim VlrPis As Decimal = 0.00
        Dim VlrCofins As Decimal = 0.00
        Dim TotalPis As Decimal = 0.00
        Dim TotalCofins As Decimal = 0.00
        Dim ws_altq_pis As String
        Dim ws_aliq_cofins As String
        Dim ControObservação As String = ""

        ' Blocks the calling thread for two seconds before the item loop, so every export takes at
        ' least that long.
        System.Threading.Thread.Sleep(2000)

        ' Each pass builds one item's [ProdutoNNN] and [ICMSNNN] sections and, depending on
        ' settings, its [IPINNN], [PISNNN] and [COFINSNNN] sections, all numbered indice + 1.
        For indice As Integer = 0 To ListaItensNota.Count - 1

            itens += 1

            ' An item coded "99999" appends the description and total of every item from the
            ' second one onward to Obs. Obs is a shared field that this function appends to and
            ' never clears, so earlier text stays in it.
            If Trim(ListaItensNota(indice).Código) = "99999" Then

                For d As Integer = 1 To ListaItensNota.Count - 1
                    Obs = Obs & " - " & Trim(ListaItensNota(d).Descrição) & " R$ " & Format(ListaItensNota(d).Total, "###,##0.00") & ", "
                Next

            End If

            rateioFrete = ListaItensNota(indice).rateioFrete
            desconto = ListaItensNota(indice).desconto
            RateioDespesas = ListaItensNota(indice).RateioDespesas
            ' Items with zero or negative quantity still produce sections but are left out of
            ' these two running sums.
            If ListaItensNota(indice).Qtde > 0 Then

                If IsDBNull(ListaItensNota(indice).ValorIcmsSubst) Then
                    ListaItensNota(indice).ValorIcmsSubst = 0.0
                End If
                ws_TotalBaseSubst = ws_TotalBaseSubst + Format(ListaItensNota(indice).Qtde * ListaItensNota(indice).Unitário, "###,##0.00") + Format(ListaItensNota(indice).ValorIcmsSubst, "###,##0.00")
                TotalProduto = TotalProduto + Format(ListaItensNota(indice).Qtde * ListaItensNota(indice).Unitário + ListaItensNota(indice).ValIpi + ListaItensNota(indice).ValorIcmsSubst, "###,##0.00")
            End If

            ' A missing product ends the export here, before any file is written.
            Produto = OProduto.ConsultarProdutoPorCódigo(ListaItensNota(indice).Código)
            If Produto Is Nothing Then
                MsgBox("Produto Não Encontrado: " & ListaItensNota(indice).Código & " " & Err.Description & ", Operação Cancelada.")
                Exit Function
            End If
            If Trim(Produto.NCM) = "" Then
                MsgBox("Produto Não Possui NCM Cadastrado: " & ListaItensNota(indice).Código & " , Operação Cancelada.")
                Exit Function
            End If


            var_tp = 0
            nNaturezaDaOperação = 1
            CódigoDeVenda = 1
            SubTributaria = ListaItensNota(indice).Sittributária
            ' ws_cfop is taken from the item on each pass; the Servico setting below assigns the
            ' same value again.
            ws_cfop = ListaItensNota(indice).cfop
            ws_indicador = "1"
            If Trim(Fu_le_Meuini("Produtos", "pis", 10)) <> "" Then
                ws_pis = "S"
                ws_cofins = "S"
            Else
                ws_pis = "N"
                ws_cofins = "N"
            End If
            If UCase(Fu_le_Meuini("Produtos", "Servico", 3)) = "S" Then
                ws_cfop = ListaItensNota(indice).cfop
            End If
            ' With ImprimirReferencia "S", cProd is the product reference when that is non-empty,
            ' otherwise the stock code. ImprimirBarrasNoProduto "S" later overrides both with the
            ' barcode.
            If UCase(Fu_le_Meuini("NotaFiscal", "ImprimirReferencia", 3)) = "S" Then
                If Trim(Produto.estoque_referência) <> "" Then
                    ws_cProd = Trim(Produto.estoque_referência)
                Else
                    ws_cProd = Trim(Produto.estoque_codigo)
                End If
            Else
                ws_cProd = Trim(Produto.estoque_codigo)
            End If
            ' With ImprimirBarras "N", cEAN is empty, except that barcodes starting with "788" or
            ' "200" write "SEM GTIN".
            If UCase(Fu_le_Meuini("NotaFiscal", "ImprimirBarras", 3)) = "N" Then
                ws_cEAN = ""
                Select Case Mid(Produto.estoque_CodBarras, 1, 3)
                    Case "788"
                        ws_cEAN = "SEM GTIN"
                    Case "200"
                        ws_cEAN = "SEM GTIN"
                End Select
            Else
                ' Otherwise a barcode is kept only when it is numeric, has at least 12 characters
                ' and passes Ean13; anything else becomes "SEM GTIN". Ean13's "True"/"False" text
                ' converts to Boolean in the If.
                ws_cEAN = Trim(Produto.estoque_CodBarras) & " "

                If IsNumeric(Produto.estoque_CodBarras) Then
                    If Len(Produto.estoque_CodBarras) >= 12 Then
                        If Ean13(Produto.estoque_CodBarras.Trim) Then
                            ws_cEAN = (Trim(Produto.estoque_CodBarras))
                        Else
                            ws_cEAN = "SEM GTIN"
                        End If
                    Else
                        ws_cEAN = "SEM GTIN"
                    End If
                Else
                    ws_cEAN = "SEM GTIN"
                End If

                ' After validation, the "788" and "200" prefixes force "SEM GTIN", even for a code
                ' that passed Ean13.
                Select Case Mid(Produto.estoque_CodBarras, 1, 3)
                    Case "788"
                        ws_cEAN = "SEM GTIN"
                    Case "200"
                        ws_cEAN = "SEM GTIN"
                End Select
            End If
            If UCase(Fu_le_Meuini("NotaFiscal", "ImprimirBarrasNoProduto", 3)) = "S" Then
                ws_cProd = Produto.estoque_CodBarras
            End If


            ' A cest setting of "N" clears the CEST on both the product and the item, so CEST is
            ' written empty.
            If UCase(Trim(Fu_le_Meuini("NotaFiscal", "cest", 3))) = "N" Then
                Produto.Cest = ""
                ListaItensNota(indice).CEST = ""
            End If
            ' Format "000" pads the section number to three digits; a 1000th item would get a
            ' four-digit number.
            ws_linha = ws_linha & "[Produto" & Format(indice + 1, "000") & "]" & vbCrLf
            ws_linha = ws_linha & "cProd=" & ws_cProd & vbCrLf
            ws_linha = ws_linha & "cEAN=" & ws_cEAN & vbCrLf
            ws_linha = ws_linha & "cEANTrib=" & ws_cEAN & vbCrLf
            ws_linha = ws_linha & "xProd=" & Trim(SubstituiAcentos(ListaItensNota(indice).Descrição)) & msgSimbolos & vbCrLf
            ws_linha = ws_linha & "NCM =" & Produto.NCM & vbCrLf
            ws_linha = ws_linha & "CEST =" & ListaItensNota(indice).CEST & vbCrLf
            ws_linha = ws_linha & "EXTIPI=" & vbCrLf
            ws_linha = ws_linha & "CFOP=" & ws_cfop & vbCrLf
            ws_linha = ws_linha & "uCom = " & Trim(Produto.estoque_unidade) & vbCrLf
            ' Quantity and prices go through Format and then TrocaPontoVirgula. Under a
            ' comma-decimal culture, 2.5 becomes "2,5000" and then "2.5000".
            ws_linha = ws_linha & "qCom=" & TrocaPontoVirgula(Format(ListaItensNota(indice).Qtde, "0.0000")) & vbCrLf
            ws_linha = ws_linha & "vUnCom=" & TrocaPontoVirgula(Format(ListaItensNota(indice).Unitário, Decimais)) & vbCrLf
            ws_linha = ws_linha & "vProd=" & TrocaPontoVirgula(Format(ListaItensNota(indice).Total, Decimais)) & vbCrLf
            If IdDest = "3" Then
                ws_linha = ws_linha & "uTrib =KG" & vbCrLf
            Else
                ws_linha = ws_linha & "uTrib =" & Trim(Produto.estoque_unidade) & vbCrLf
            End If
            ws_linha = ws_linha & "qTrib=" & TrocaPontoVirgula(Format(ListaItensNota(indice).Qtde, "0.0000")) & vbCrLf
            ws_linha = ws_linha & "vUnTrib=" & TrocaPontoVirgula(Format(ListaItensNota(indice).Unitário, Decimais)) & vbCrLf
            ' vDesc, vFrete and vOutro write the Decimal's default text without TrocaPontoVirgula,
            ' so their decimal mark follows the culture.
            ws_linha = ws_linha & "vDesc=" & desconto & vbCrLf
            ws_linha = ws_linha & "vFrete=" & rateioFrete & vbCrLf
            ws_linha = ws_linha & "vSeguro=" & 0 & vbCrLf
            ws_linha = ws_linha & "vSeg=" & 0 & vbCrLf
            ws_linha = ws_linha & "vOutro=" & RateioDespesas & vbCrLf
            ws_linha = ws_linha & "indTot=1" & vbCrLf
            ws_linha = ws_linha & "xPed=" & ListaItensNota(indice).PedidoCompra & vbCrLf
            ws_linha = ws_linha & "nitemPed=" & ListaItensNota(indice).ItemCompra & vbCrLf
            ws_linha = ws_linha & "nFCI=" & vbCrLf
            ws_linha = ws_linha & "nRECOPI=" & vbCrLf
            ws_linha = ws_linha & "pDevol=" & TrocaPontoVirgula(Format(ListaItensNota(indice).pIPIDevolvido, "0.0000")) & vbCrLf
            ws_linha = ws_linha & "vIPIDevol=" & TrocaPontoVirgula(Format(ListaItensNota(indice).vIPIDevolvido, "0.0000")) & vbCrLf

            ' When both ImprimirComplementoProduto and ImprimirObsProduto are "S", infAdProd
            ' appears twice in the same section.
            If UCase(Fu_le_Meuini("NotaFiscal", "ImprimirComplementoProduto", 3).ToUpper) = "S" Then
                ws_linha = ws_linha & "infAdProd=" & Trim(SubstituiAcentos(Produto.estoque_descrição2.Trim)) & vbCrLf
            End If
            If UCase(Fu_le_Meuini("NotaFiscal", "ImprimirObsProduto", 3).ToUpper) = "S" Then
                ws_linha = ws_linha & "infAdProd=" & Trim(SubstituiAcentos(Produto.estoque_memo.Trim)) & vbCrLf
            End If


            ws_TotalBase = ws_TotalBase + (ListaItensNota(indice).Qtde * ListaItensNota(indice).Unitário) + Format(ListaItensNota(indice).ValorIcmsSubst, "###,##0.00")


            If Trim(ws_indicador) = "0" Then
                ws_TotalBaseProprio = ws_TotalBaseProprio + ListaItensNota(indice).Qtde * ListaItensNota(indice).Unitário
            End If

            ws_linha = ws_linha & "vTotTrib=" & TrocaPontoVirgula(Trim(Format(ListaItensNota(indice).Imposto, "0.00"))) & vbCrLf
            ws_linha = ws_linha & vbCrLf

            ' vPercRpa is refreshed from RPA on each item when that setting is non-empty;
            ' otherwise it keeps its earlier value, which starts at 0.
            If Trim(Fu_le_Meuini("NotaFiscal", "RPA", 5)).Trim <> "" Then
                vPercRpa = FormatNumber(Fu_le_Meuini("NotaFiscal", "RPA", 5), 2)
            End If

            ' Characters 2 to 4 of Sittributária select the case, and the first character is the
            ' origin written as orig below. Example: "0101" gives origin "0" and case "101".
            Select Case Mid(ListaItensNota(indice).Sittributária, 2, 3)
                Case "101"
                    If UCase(Fu_le_Meuini("NotaFiscal", "PermitirICMS", 3).Trim.ToUpper) <> "S" Then
                        If Trim(Fu_le_Meuini("NotaFiscal", "RPA", 5)) <> "" Then

                            ' Example: a Total of 100.00, a freight share of 10.00 and RPA 2.5
                            ' give (110.00 × 2.5) / 100 = 2.75 for VlrRedIcms, which is added to
                            ' TotRedIcmsSt, while 110.00 is added to VBaseICms.
                            VlrRedIcms = FormatNumber(((ListaItensNota(indice).Total + rateioFrete) * vPercRpa) / 100, 2)
                            TotRedIcmsSt = TotRedIcmsSt + VlrRedIcms
                            VBaseICms = VBaseICms + ListaItensNota(indice).Total + rateioFrete
                        Else
                            MsgBox("Percentual de Aproveitamento de ICMS Inválido, Verificar RPA.", MsgBoxStyle.Critical)
                        End If
                    End If
                Case "102"
                ' Case 201 makes the same calculation without checking RPA, and also adds the
                ' item's ST value to ws_TotalBase.
                Case "201"
                    If UCase(Fu_le_Meuini("NotaFiscal", "PermitirICMS", 3).Trim.ToUpper) <> "S" Then
                        VlrRedIcms = FormatNumber(((ListaItensNota(indice).Total + rateioFrete) * vPercRpa) / 100, 2)
                        TotRedIcmsSt = TotRedIcmsSt + VlrRedIcms
                        VBaseICms = VBaseICms + ListaItensNota(indice).Total + rateioFrete
                        ws_TotalBase = FormatNumber(ws_TotalBase + ListaItensNota(indice).ValorIcmsSubst, 2)
                    End If
                ' Cases 202 and 203 add the item's ST base to vBaseOpPropria, which later adds the
                ' own-operation ICMS text to Obs.
                Case "202"
                    vBaseOpPropria = vBaseOpPropria + ListaItensNota(indice).BaseIcmsSubst
                Case "203"
                    vBaseOpPropria = vBaseOpPropria + ListaItensNota(indice).BaseIcmsSubst
                    ws_TotalBase = FormatNumber(ws_TotalBase + ListaItensNota(indice).ValorIcmsSubst, 2)
                Case "500"
                Case "900"
            End Select
            ws_linha = ws_linha & vbCrLf

            ws_linha = ws_linha & "[ICMS" & Format(indice + 1, "000") & "]" & vbCrLf
            ws_linha = ws_linha & "orig =" & Mid(SubTributaria, 1, 1) & vbCrLf


            ' Regimes "3" and "2" write a two-character CST from characters 2 and 3. Any other
            ' regime writes a three-character CSOSN from characters 2 to 4. IdDest "3" replaces
            ' both with fixed codes.
            If Empresa.Regime = "3" Then
                If IdDest = "3" Then
                    ws_linha = ws_linha & "CST=" & "41" & vbCrLf
                Else
                    ws_linha = ws_linha & "CST=" & Mid(ListaItensNota(indice).Sittributária, 2, 2) & vbCrLf
                End If
            ElseIf Empresa.Regime = "2" Then
                If IdDest = "3" Then
                    ws_linha = ws_linha & "CST=" & "41" & vbCrLf
                Else
                    ws_linha = ws_linha & "CST=" & Mid(ListaItensNota(indice).Sittributária, 2, 2) & vbCrLf
                End If
            Else
                If IdDest = "3" Then
                    ws_linha = ws_linha & "CSOSN =" & "300" & vbCrLf
                Else
                    ws_linha = ws_linha & "CSOSN =" & Mid(ListaItensNota(indice).Sittributária, 2, 3) & vbCrLf
                End If
            End If

            ' modBC is always 5 here.
            ws_linha = ws_linha & "modBC=" & "5" & vbCrLf
            ws_linha = ws_linha & "pRedBC=" & TrocaPontoVirgula(Format(ListaItensNota(indice).PercRedBaseIcms, "0.00")) & vbCrLf
            ' A reduced base on any item sets ws_ObsIcmsRed from MensagemIcmsReduzido, unless the
            ' customer's Rg_inscr reads ISENTO. The field is shared and not cleared here, so its
            ' text also reaches later exports.
            If ListaItensNota(indice).PercRedBaseIcms > 0 Then
                If Cliente.Rg_inscr.ToUpper.Trim <> "ISENTO" Then
                    ws_ObsIcmsRed = Trim(Fu_le_Meuini("NotaFiscal", "MensagIcmsReduzido", 200))
                End If
            End If
            ' Base, rate and value are written only when the item has ICMS. Otherwise zeros are
            ' written, which TrocaPontoVirgula turns into empty values under a comma-decimal
            ' culture.
            If ListaItensNota(indice).ValIcms > 0 Then
                ws_linha = ws_linha & "vBC=" & TrocaPontoVirgula(Format(ListaItensNota(indice).BaseIcms, "0.00")) & vbCrLf
                ws_linha = ws_linha & "pICMS=" & FormatNumber(ListaItensNota(indice).PercIcms, 2) & vbCrLf
                ws_linha = ws_linha & "vICMS=" & TrocaPontoVirgula(Format(ListaItensNota(indice).ValIcms, "0.00")) & vbCrLf
            Else
                ws_linha = ws_linha & "vBC=" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
                ws_linha = ws_linha & "pICMS=" & FormatNumber(0, 2) & vbCrLf
                ws_linha = ws_linha & "vICMS=" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
            End If
            ' An item with ST gets modBCST 4 and the state's internal rate as pICMSST. Without ST,
            ' modBCST is empty and pICMSST is "0.00".
            If ListaItensNota(indice).ValorIcmsSubst > 0 Then
                ws_linha = ws_linha & "modBCST=" & "4" & vbCrLf
            Else
                ws_linha = ws_linha & "modBCST=" & vbCrLf
            End If
            ws_linha = ws_linha & "pMVAST=" & TrocaPontoVirgula(Format(ListaItensNota(indice).MargemIcmsSubst, "0.00")) & vbCrLf
            ws_linha = ws_linha & "pRedBCST=" & vbCrLf
            ws_linha = ws_linha & "vBCST=" & TrocaPontoVirgula(Format(ListaItensNota(indice).BaseIcmsSubst, "0.00")) & vbCrLf
            If ListaItensNota(indice).ValorIcmsSubst > 0 Then
                ws_linha = ws_linha & "pICMSST=" & TrocaPontoVirgula(Format(Estado.AliqInterna, "0.00")) & vbCrLf
            Else
                ws_linha = ws_linha & "pICMSST=" & "0.00" & vbCrLf
            End If
            ws_linha = ws_linha & "vICMSST=" & TrocaPontoVirgula(Format(ListaItensNota(indice).ValorIcmsSubst, "0.00")) & vbCrLf
            ws_linha = ws_linha & "UFST=" & vbCrLf
            ws_linha = ws_linha & "pBCOp=" & vbCrLf
            ws_linha = ws_linha & "pST=" & vbCrLf
            ws_linha = ws_linha & "vICMSSubstituto=" & vbCrLf
            ws_linha = ws_linha & "motDesICMS=" & vbCrLf
            '----------------
            ws_linha = ws_linha & "vBCSTRet=" & TrocaPontoVirgula(Format(ListaItensNota(indice).vBCFCPSTRet, "0.00")) & vbCrLf
            ws_linha = ws_linha & "vBCFCPST=" & TrocaPontoVirgula(Format(ListaItensNota(indice).vBCFCPST, "0.00")) & vbCrLf
            ws_linha = ws_linha & "pFCPST=" & TrocaPontoVirgula(Format(ListaItensNota(indice).pFCPST, "0.00")) & vbCrLf
            ws_linha = ws_linha & "vFCPST=" & TrocaPontoVirgula(Format(ListaItensNota(indice).vFCPST, "0.00")) & vbCrLf
            ws_linha = ws_linha & "vBCFCPSTRet=" & TrocaPontoVirgula(Format(ListaItensNota(indice).vBCFCPSTRet, "0.00")) & vbCrLf
            ws_linha = ws_linha & "vFCPSTRet=" & TrocaPontoVirgula(Format(ListaItensNota(indice).vFCPSTRet, "0.00")) & vbCrLf
            ' Regime "3" leaves the credit keys empty. Other regimes fill them only for CSOSN 101,
            ' from vPercRpa and VlrRedIcms.
            If Empresa.Regime = "3" Then
                ws_linha = ws_linha & "pCredSN=" & vbCrLf
                ws_linha = ws_linha & "vCredICMSSN=" & vbCrLf
            Else
                If Mid(ListaItensNota(indice).Sittributária, 2, 3) = "101" Then
                    ws_linha = ws_linha & "pCredSN=" & vPercRpa & vbCrLf
                    ' VlrRedIcms is not reset per item, so when the 101 calculation is skipped for
                    ' this item, it still holds the last computed value.
                    ws_linha = ws_linha & "vCredICMSSN=" & VlrRedIcms & vbCrLf
                Else
                    ws_linha = ws_linha & "pCredSN=" & vbCrLf
                    ws_linha = ws_linha & "vCredICMSSN=" & vbCrLf
                End If
            End If
            ws_linha = ws_linha & "vBCSTDest=" & vbCrLf
            ws_linha = ws_linha & "vICMSSTDest=" & vbCrLf
            ws_linha = ws_linha & "vICMSDeson=" & vbCrLf
            ws_linha = ws_linha & "vICMSOp=" & vbCrLf
            ws_linha = ws_linha & vbCrLf
            ' pFCP and vFCP are written only when the company is in RJ and the buyer's state
            ' equals the company's.
            If Empresa.Estado.Trim.ToUpper = "RJ" Then
                If Endereço.Estado = Empresa.Estado.Trim Then
                    ws_linha = ws_linha & "pFCP=" & FormatNumber(Estado.FCP, 2) & vbCrLf
                    ws_linha = ws_linha & "vFCP=" & TrocaPontoVirgula(Format(ListaItensNota(indice).vFCPUFDest, "0.00")) & vbCrLf
                End If
            End If
            ws_linha = ws_linha & vbCrLf
            '########################################################################################################################################
            ' IPI
            If UCase(Fu_le_Meuini("NotaFiscal", "ImprimirIPI", 3).Trim.ToUpper) <> "N" Then
                ws_linha = ws_linha & "[IPI" & Format(indice + 1, "000") & "]" & vbCrLf
                ws_linha = ws_linha & "CST = " & ListaItensNota(indice).SitTribIpi & vbCrLf
                ws_linha = ws_linha & "clEnq =" & vbCrLf
                ws_linha = ws_linha & "CNPJProd =" & vbCrLf
                ws_linha = ws_linha & "cSelo =" & vbCrLf
                ws_linha = ws_linha & "qSelo =" & vbCrLf
                ws_linha = ws_linha & "cEnq =" & "999" & vbCrLf
                ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(ListaItensNota(indice).BaseIpi, "0.00")) & vbCrLf
                ws_linha = ws_linha & "qUnid =" & vbCrLf
                ws_linha = ws_linha & "vUnid =" & vbCrLf
                ws_linha = ws_linha & "pIPI =" & FormatNumber(ListaItensNota(indice).PerIpi, 2) & vbCrLf
                ws_linha = ws_linha & "vIPI = " & TrocaPontoVirgula(Format(ListaItensNota(indice).ValIpi, "0.00")) & vbCrLf
                ws_linha = ws_linha & vbCrLf
            End If
            ' PIS and COFINS sections exist only when Produtos/pis is non-empty. The rates
            ' themselves come from NotaFiscal/pis and NotaFiscal/cofins.
            If Trim(Fu_le_Meuini("Produtos", "pis", 10)) <> "" Then
                ' PIS--------------------------------------
                If ws_pis = "S" Then

                    ws_altq_pis = Trim(Fu_le_Meuini("NotaFiscal", "pis", 10))
                    ' An empty rate shows a message and writes no [PISNNN] section for the item,
                    ' but the export continues.
                    If ws_altq_pis.Trim = "" Then
                        MsgBox("Verificar aliquota de PIS/Cofins.", MsgBoxStyle.Critical)
                        ws_altq_pis = 0
                    Else
                        VlrPis = FormatNumber((ListaItensNota(indice).Total * ws_altq_pis) / 100, 2)
                        ' TotalPis sums the stored ValPis of each item, not the VlrPis computed on
                        ' the line above; it feeds vPIS in [total].
                        TotalPis = TotalPis + ListaItensNota(indice).ValPis

                        ws_linha = ws_linha & "[PIS" & Format(indice + 1, "000") & "]" & vbCrLf
                        ws_linha = ws_linha & "CST =" & ListaItensNota(indice).CSTPis & vbCrLf

                        ' The base depends on two settings. Example with a Total of 100.00,
                        ' freight of 10.00, a discount of 5.00 and ICMS of 18.00: both "S" gives
                        ' 87.00, only RetirarIcmsPisCofins gives 77.00, only CobrarFreteNoPis
                        ' gives 105.00, and neither gives 95.00.
                        If ListaItensNota(indice).ValPis > 0 Then
                            If UCase(Fu_le_Meuini("NotaFiscal", "RetirarIcmsPisCofins", 3).Trim.ToUpper) = "S" Then
                                If UCase(Fu_le_Meuini("NotaFiscal", "CobrarFreteNoPis", 3).Trim.ToUpper) = "S" Then
                                    ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(ListaItensNota(indice).Total + ListaItensNota(indice).rateioFrete - ListaItensNota(indice).desconto - ListaItensNota(indice).ValIcms, "0.00")) & vbCrLf
                                Else
                                    ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(ListaItensNota(indice).Total - ListaItensNota(indice).desconto - ListaItensNota(indice).ValIcms, "0.00")) & vbCrLf
                                End If
                            Else
                                If UCase(Fu_le_Meuini("NotaFiscal", "CobrarFreteNoPis", 3).Trim.ToUpper) = "S" Then
                                    ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(ListaItensNota(indice).Total + ListaItensNota(indice).rateioFrete - ListaItensNota(indice).desconto, "0.00")) & vbCrLf
                                Else
                                    ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(ListaItensNota(indice).Total - ListaItensNota(indice).desconto, "0.00")) & vbCrLf
                                End If
                            End If

                            ' pPIS is the setting's text as typed, while pCOFINS below goes
                            ' through FormatNumber.
                            ws_linha = ws_linha & "pPIS =" & ws_altq_pis & vbCrLf
                            ws_linha = ws_linha & "qBCProd =" & vbCrLf
                            ws_linha = ws_linha & "vAliqProd =" & vbCrLf
                            ws_linha = ws_linha & "vPIS =" & TrocaPontoVirgula(Format(ListaItensNota(indice).ValPis, "0.00")) & vbCrLf
                        Else
                            ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
                            ws_linha = ws_linha & "pPIS =" & FormatNumber(0, 2) & vbCrLf
                            ws_linha = ws_linha & "qBCProd =" & vbCrLf
                            ws_linha = ws_linha & "vAliqProd =" & vbCrLf
                            ws_linha = ws_linha & "vPIS =" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
                        End If
                    End If
                    ws_linha = ws_linha & vbCrLf
                Else
                    ws_altq_pis = 0
                    TotalPis = 0
                End If

                ' COFINS follows the same shape as PIS, and it also uses the CobrarFreteNoPis
                ' setting for its base.
                If ws_cofins = "S" Then
                    '  Cofins--------------------------------------

                    ws_aliq_cofins = Trim(Fu_le_Meuini("NotaFiscal", "cofins", 10))
                    If ws_aliq_cofins.Trim = "" Then
                        MsgBox("Verificar aliquota de PIS/Cofins.", MsgBoxStyle.Critical)
                        ws_aliq_cofins = 0
                    Else
                        VlrCofins = FormatNumber((ListaItensNota(indice).Total * ws_aliq_cofins) / 100, 2)
                        TotalCofins = TotalCofins + ListaItensNota(indice).ValCofins

                        ws_linha = ws_linha & "[COFINS" & Format(indice + 1, "000") & "]" & vbCrLf
                        ws_linha = ws_linha & "CST =" & ListaItensNota(indice).CSTCofins & vbCrLf

                        If ListaItensNota(indice).ValCofins > 0 Then
                            If UCase(Fu_le_Meuini("NotaFiscal", "RetirarIcmsPisCofins", 3).Trim.ToUpper) = "S" Then
                                If UCase(Fu_le_Meuini("NotaFiscal", "CobrarFreteNoPis", 3).Trim.ToUpper) = "S" Then
                                    ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(ListaItensNota(indice).Total + ListaItensNota(indice).rateioFrete - ListaItensNota(indice).desconto - ListaItensNota(indice).ValIcms, "0.00")) & vbCrLf
                                Else
                                    ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(ListaItensNota(indice).Total - ListaItensNota(indice).desconto - ListaItensNota(indice).ValIcms, "0.00")) & vbCrLf
                                End If
                            Else
                                If UCase(Fu_le_Meuini("NotaFiscal", "CobrarFreteNoPis", 3).Trim.ToUpper) = "S" Then
                                    ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(ListaItensNota(indice).Total + ListaItensNota(indice).rateioFrete - ListaItensNota(indice).desconto, "0.00")) & vbCrLf
                                Else
                                    ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(ListaItensNota(indice).Total - ListaItensNota(indice).desconto, "0.00")) & vbCrLf
                                End If
                            End If
                            ws_linha = ws_linha & "pCOFINS =" & FormatNumber(ws_aliq_cofins, 2) & vbCrLf
                            ws_linha = ws_linha & "qBCProd =" & vbCrLf
                            ws_linha = ws_linha & "vAliqProd =" & vbCrLf
                            ws_linha = ws_linha & "vCOFINS =" & FormatNumber(ListaItensNota(indice).ValCofins, 2) & vbCrLf
                        Else
                            ws_linha = ws_linha & "vBC =" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
                            ws_linha = ws_linha & "pCOFINS =" & FormatNumber(0, 2) & vbCrLf
                            ws_linha = ws_linha & "qBCProd =" & vbCrLf
                            ws_linha = ws_linha & "vAliqProd =" & vbCrLf
                            ws_linha = ws_linha & "vCOFINS =" & FormatNumber(0, 2) & vbCrLf
                        End If
                    End If

                    ws_linha = ws_linha & vbCrLf
                Else
                    ws_aliq_cofins = 0
                    TotalCofins = 0
                End If
            End If

        Next
        '################################################################################
        ' Total da Nota
        '################################################################################
        ws_linha = ws_linha & "[total]" & vbCrLf
        ' The totals come from the stored invoice, not from the item sums; only vPIS and vCOFINS
        ' use the sums built in the loop.
        If Fatura.ValorIcms > 0 Then
            ws_linha = ws_linha & "vBC=" & TrocaPontoVirgula(Format(Fatura.BaseIcms, "0.00")) & vbCrLf
            ws_linha = ws_linha & "vICMS =" & TrocaPontoVirgula(Format(Fatura.ValorIcms, "0.00")) & vbCrLf
        Else
            ws_linha = ws_linha & "vBC=" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
            ws_linha = ws_linha & "vICMS =" & TrocaPontoVirgula(Format(0, "0.00")) & vbCrLf
        End If
        ws_linha = ws_linha & "vICMSDeson=" & Format(0, "0.00") & vbCrLf
        ws_linha = ws_linha & "vBCST=" & TrocaPontoVirgula(Format(Fatura.BaseSubst, "0.00")) & vbCrLf
        ws_linha = ws_linha & "vST=" & TrocaPontoVirgula(Format(Fatura.IcmSubst, "0.00")) & vbCrLf
        ' vProd is TotalProdutos plus vTotalICMSST minus ws_TotalBaseProprio. In this code both of
        ' those stay 0, so vProd and the later ValorProduto lines equal TotalProdutos.
        ws_linha = ws_linha & "vProd=" & Format(Fatura.TotalProdutos + vTotalICMSST - ws_TotalBaseProprio, "0.00") & vbCrLf
        ws_linha = ws_linha & "vFrete=" & TrocaPontoVirgula(Format(Fatura.Frete, "0.00")) & vbCrLf
        ws_linha = ws_linha & "vSeg=" & Format(0, "0.00") & vbCrLf
        ws_linha = ws_linha & "vDesc=" & TrocaPontoVirgula(Format(Fatura.Desconto, "0.00")) & vbCrLf
        ws_linha = ws_linha & "vII=0" & vbCrLf
        ws_linha = ws_linha & "vIPI=" & TrocaPontoVirgula(Format(Fatura.ValorIpi, "0.00")) & vbCrLf
        ws_linha = ws_linha & "vIPIDevol=" & TrocaPontoVirgula(Format(Fatura.vIPIDevolvido, "0.00")) & vbCrLf
        ws_linha = ws_linha & "vPIS=" & Format(TotalPis, "0.00") & vbCrLf
        ws_linha = ws_linha & "vCOFINS=" & Format(TotalCofins, "0.00") & vbCrLf
        ws_linha = ws_linha & "vOutro=" & Format(Fatura.Despesa, "0.00") & vbCrLf
        ws_linha = ws_linha & "vFCPST=" & Format(Fatura.vFCPST, "0.00") & vbCrLf
        ws_linha = ws_linha & "vFCPSTRet=" & Format(Fatura.vFCPSTRet, "0.00") & vbCrLf
        ' vNF writes TotalNota's default Decimal text, while ValorNota below uses Format and
        ' TrocaPontoVirgula outside the ZerarCest branch.
        ws_linha = ws_linha & "vNF=" & Fatura.TotalNota & vbCrLf
        ws_linha = ws_linha & "vTotTrib=" & Trim(Format(Fatura.vTotTrib, "0.00")) & vbCrLf
        ' ZerarCest "S" writes zero interstate values; otherwise, IdDest "3" writes only the
        ' product and note values.
        If UCase(Trim(Fu_le_Meuini("NotaFiscal", "ZerarCest", 20))) = "S" Then
            ws_linha = ws_linha & "vFCPUFDest=0" & vbCrLf
            ws_linha = ws_linha & "vICMSUFRemet=0" & vbCrLf
            ws_linha = ws_linha & "ValorProduto=" & Format(Fatura.TotalProdutos + vTotalICMSST - ws_TotalBaseProprio, "0.00") & vbCrLf
            ws_linha = ws_linha & "ValorNota=" & Fatura.TotalNota & vbCrLf
            ws_linha = ws_linha & vbCrLf
        ElseIf IdDest = "3" Then
            ws_linha = ws_linha & "ValorProduto=" & Format(Fatura.TotalProdutos + vTotalICMSST - ws_TotalBaseProprio, "0.00") & vbCrLf
            ws_linha = ws_linha & "ValorNota=" & TrocaPontoVirgula(Format(Fatura.TotalNota, "0.00")) & vbCrLf
            ws_linha = ws_linha & vbCrLf
        Else
            ' For a company in RJ, a buyer in the same state gets vFCP. A buyer elsewhere, or any
            ' company outside RJ, gets the destination-state fields.
            If Empresa.Estado.Trim.ToUpper = "RJ" Then
                If Endereço.Estado = Empresa.Estado.Trim Then
                    ws_linha = ws_linha & "vFCP=" & TrocaPontoVirgula(Format(Fatura.vFCPUFDest, "0.00")) & vbCrLf
                Else
                    ws_linha = ws_linha & "vBCFCPUFDest=" & TrocaPontoVirgula(Format(Fatura.BaseSubst, "0.00")) & vbCrLf
                    ws_linha = ws_linha & "vFCPUFDest=" & TrocaPontoVirgula(Format(Fatura.vFCPUFDest, "0.00")) & vbCrLf
                    ws_linha = ws_linha & "vICMSUFDest=" & TrocaPontoVirgula(Format(Fatura.vICMSUFDest, "0.00")) & vbCrLf
                    ws_linha = ws_linha & "vICMSUFRemet=" & TrocaPontoVirgula(Format(Fatura.vICMSUFRemet, "0.00")) & vbCrLf
                End If
            Else
                ws_linha = ws_linha & "vBCFCPUFDest=" & TrocaPontoVirgula(Format(Fatura.BaseSubst, "0.00")) & vbCrLf
                ws_linha = ws_linha & "vFCPUFDest=" & TrocaPontoVirgula(Format(Fatura.vFCPUFDest, "0.00")) & vbCrLf
                ws_linha = ws_linha & "vICMSUFDest=" & TrocaPontoVirgula(Format(Fatura.vICMSUFDest, "0.00")) & vbCrLf
                ws_linha = ws_linha & "vICMSUFRemet=" & TrocaPontoVirgula(Format(Fatura.vICMSUFRemet, "0.00")) & vbCrLf
            End If
            ws_linha = ws_linha & "ValorProduto=" & Format(Fatura.TotalProdutos + vTotalICMSST - ws_TotalBaseProprio, "0.00") & vbCrLf
            ws_linha = ws_linha & "ValorNota=" & TrocaPontoVirgula(Format(Fatura.TotalNota, "0.00")) & vbCrLf
            ws_linha = ws_linha & vbCrLf
        End If
        ws_linha = ws_linha & "[Transportador]" & vbCrLf
        ws_linha = ws_linha & "modFrete = 9" & vbCrLf

        ws_linha = ws_linha & vbCrLf

        ' A single payment line carries the whole TotalNota, with payment type "01 " (trailing
        ' space included).
        ws_linha = ws_linha & "[PAG001]" & vbCrLf
        ws_linha = ws_linha & "tpag =" & "01 " & vbCrLf
        ws_linha = ws_linha & "vPag =" & TrocaPontoVirgula(Format(Fatura.TotalNota, "0.00")) & vbCrLf

        ' Example: a vBaseOpPropria of 200.00 and a ws_aliqIcms of 18 append a base of 200,00 and
        ' an own-operation ICMS of 36,00 under a comma-decimal culture. The text is skipped only
        ' when MensagemOperacaoPropria is exactly "N".
        If Val(vBaseOpPropria) > 0 Then
            If Trim(Fu_le_Meuini("notafiscal", "MensagemOperacaoPropria", 3)) <> "N" Then
                If Val(vBaseOpPropria) > 0 Then
                    Obs = Obs & " Base de ICMS = R$ " & Format(vBaseOpPropria, "##0.00") & " "
                    Obs = Obs & " ICMS Op.Propria = R$ " & Format((vBaseOpPropria * ws_aliqIcms) / 100, "##.00")
                End If
            End If
        End If

        ' The approximate-tax note with Fatura.vTotTrib is appended to Obs on every export.
        Obs = Obs & " - Valor Aproximado dos Tributos Conforme Lei Nº 12.741/2012 R$ " & (Format(Fatura.vTotTrib, "0.00")) & " Fonte: IBPT - "
        If ControObservação <> "" Then
            Obs = Obs & ControObservação

        End If
        ControObservação = ""

        ws_linha = ws_linha & "[DadosAdicionais]" & vbCrLf
        ws_linha = ws_linha & "infAdFisco=" & ControObservação & vbCrLf
        ' infCpl joins the MensagemFixa setting, Obs and ws_ObsIcmsRed, separated by " - " and a
        ' space.
        ws_linha = ws_linha & "infCpl=" & Trim(Fu_le_Meuini("Notafiscal", "MensagemFixa", 900)) & " - " & Trim(Obs) & " " & ws_ObsIcmsRed
        ws_linha = ws_linha & vbCrLf

        If IdDest = "3" Then
            ws_linha = ws_linha & "[Exporta]" & vbCrLf
            ws_linha = ws_linha & "UFSaidaPais =" & SubstituiAcentos(Empresa.Estado) & vbCrLf
            ws_linha = ws_linha & "xLocExporta =" & SubstituiAcentos(Empresa.Cidade) & vbCrLf
            ws_linha = ws_linha & "xLocDespacho =" & SubstituiAcentos(Empresa.Cidade) & vbCrLf

        End If
        ' A ResponsavelTecnico setting of "S" adds an [infRespTec] section with fixed contact
        ' values.
        If UCase(Fu_le_Meuini("NotaFiscal", "ResponsavelTecnico", 3).Trim.ToUpper) = "S" Then
            ws_linha = ws_linha & vbCrLf
            ws_linha = ws_linha & "[infRespTec]" & vbCrLf
            ws_linha = ws_linha & "cnpj=00000000000000" & vbCrLf
            ws_linha = ws_linha & "xContato = Suporte" & vbCrLf
            ws_linha = ws_linha & "email = suporte@softhouse.example" & vbCrLf
            ws_linha = ws_linha & "fone = 1100000000" & vbCrLf
        End If

        ' ws_erro is set to 0 just before writing, so a call that gets this far reports success
        ' unless the write throws.
        Try

            ws_erro = 0
            ' The file goes under an NFE folder below App_Path() and is named by the trimmed note
            ' number plus ".txt", for example "00000042.txt".
            LogSefaz.log(ws_linha, App_Path() & "\NFE\" & Trim(NúmeroDaNota) & ".txt")

        Catch ex As Exception
            MsgBox("Erro Gerando Arquivo Txt. " & Err.Description)

            ' ws_erro ends at 1 when the file was not written. The early Exit Function paths
            ' above leave ws_erro untouched.
            ws_erro = 1

        End Try
    End Function
    ''' <summary>
    ''' Returns False for Nothing or "" without running the pattern; otherwise the whole string must
    ''' match.
    ''' </summary>
    Public Function IsValidEmail(ByVal email As String) As Boolean
        Dim testEmail As Regex = New Regex("^[-a-zA-Z0-9][-.a-zA-Z0-9]*@[-.a-zA-Z0-9]+(\.[-.a-zA-Z0-9]+)*\.(com|edu|info|gov|int|mil|net|org|biz|name|museum|coop|aero|pro|tv|[a-zA-Z]{2})$", RegexOptions.IgnorePatternWhitespace)
        Dim valid As Boolean = False
        If [String].IsNullOrEmpty(email) Then
            valid = False
        Else
            valid = testEmail.IsMatch(email)
        End If
        Return valid
    End Function
End Module
End Namespace
