' Reads movement rows from two databases into lists of Model.Movimento: MovimentoOFF uses
' ConnectionStringOFF and Movimento uses ConnectionString. In each class the public lookups build
' the SQL. Consultar then opens a fresh connection, binds the positional parameters and drains the
' reader. AtualizaCampos maps the current row of the shared MyDR and fills fixed defaults for
' nulls. Consultar returns Nothing both when no row matches and after an error, so callers must
' test for Nothing before iterating.
Imports System.Data.OleDb
Imports Pdv.Model
Namespace Pdv.DAO
Public Class MovimentoOFF

    Public Function ConsultarMovimentoPorNumDoc(NúmeroDocumento As String)
        ' Only rows with tipo 'S' are returned, and the document number is bound as a parameter.
        MySql = "select * from Movimento where numdoc=? and tipo='S'"
        Return Consultar(MySql, NúmeroDocumento)
    End Function
    Public Function ConsultarMovimentoPorData(Data As Date)
        ' The date is converted to text and cut by position, so it must render as dd/MM/yyyy.
        ' Characters 7–10, 4–5 and 1–2 are put back together as yyyy/MM/dd inside # delimiters as
        ' a date literal. No parameters are bound for this query.
        MySql = "select * from Movimento where data =#" & Mid$(Data, 7, 4) & "/" & Mid$(Data, 4, 2) & "/" & Mid$(Data, 1, 2) & "#"
        Return Consultar(MySql)
    End Function

    ''' <summary>
    ''' Each call puts a new connection and command into the shared Conexao and cmd variables, so
    ''' calls must not overlap.
    ''' </summary>
    Private Function Consultar(ByVal mysql As String, ByVal ParamArray parametros() As Object) As List(Of Model.Movimento)
        Conexao = New OleDbConnection(ConnectionStringOFF)
        cmd = New OleDbCommand(mysql, Conexao)
        For Each parametro As Object In parametros
            cmd.Parameters.AddWithValue("?", If(parametro, ""))
        Next
        Try
            cmd.Connection.Open()
            ' CloseConnection ties the connection to the reader. The Finally block also closes the
            ' connection, so it is closed by the time the list reaches the caller.
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            ' When the result is empty, the method returns Nothing rather than an empty list.
            If MyDR.HasRows Then
                Dim _movimento As New List(Of Pdv.Model.Movimento)
                Do While MyDR.Read() = True
                    _movimento.Add(AtualizaCampos())
                Loop
                Return _movimento
            Else
                Return Nothing
            End If
        Catch ex As System.Exception
            ' The error is shown to the user and then swallowed. Err.Description holds the message
            ' of the caught exception.
            MsgBox("Erro: " & Err.Description)
            Return Nothing
        Finally

            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try
    End Function

    Private Function AtualizaCampos()
        ' Builds one Model.Movimento from the current row of MyDR. The columns acrescimo, data,
        ' lançamento, numdoc and qte are copied without a DBNull check, so they are expected to
        ' hold values. Every other column falls back to a default when it is null.
        Dim _movimentoOff As New Model.Movimento
        _movimentoOff.acrescimo = MyDR("acrescimo")
        ' When null, the text-like columns become a single space or "0", the numeric ones become
        ' 0, and atualizado becomes "N".
        If IsDBNull(MyDR("atualizado")) Then
            _movimentoOff.atualizado = "N"
        Else
            _movimentoOff.atualizado = MyDR("atualizado")
        End If
        If IsDBNull(MyDR("cliente")) Then
            _movimentoOff.cliente = " "
        Else
            _movimentoOff.cliente = MyDR("cliente")
        End If
        If IsDBNull(MyDR("clifor")) Then
            _movimentoOff.CliFor = "0"
        Else
            _movimentoOff.CliFor = MyDR("clifor")
        End If
        If IsDBNull(MyDR("codpro")) Then
            _movimentoOff.CodPro = "0"
        Else
            _movimentoOff.CodPro = MyDR("codpro")
        End If
        If IsDBNull(MyDR("custo")) Then
            _movimentoOff.Custo = "0"
        Else
            _movimentoOff.Custo = MyDR("custo")
        End If
        If IsDBNull(MyDR("desconto")) Then
            _movimentoOff.desconto = "0"
        Else
            _movimentoOff.desconto = MyDR("desconto")
        End If
        _movimentoOff.Data = MyDR("data")
        If IsDBNull(MyDR("hora")) Then
            ' Hora is the only field that is set to Nothing when its column is null.
            _movimentoOff.Hora = Nothing
        Else
            _movimentoOff.Hora = MyDR("hora")
        End If
        _movimentoOff.lançamento = MyDR("lançamento")
        _movimentoOff.NumDoc = MyDR("numdoc")
        _movimentoOff.qte = MyDR("qte")
        If IsDBNull(MyDR("qteanterior")) Then
            _movimentoOff.qteAnterior = 0
        Else
            _movimentoOff.qteAnterior = MyDR("qteanterior")
        End If
        If IsDBNull(MyDR("referência")) Then
            _movimentoOff.referência = " "
        Else
            _movimentoOff.referência = MyDR("referência")
        End If

        If IsDBNull(MyDR("tipo")) Then
            _movimentoOff.tipo = " "
        Else
            _movimentoOff.tipo = MyDR("tipo")
        End If
        If IsDBNull(MyDR("valunitário")) Then
            _movimentoOff.ValUnitário = 0
        Else
            _movimentoOff.ValUnitário = MyDR("valunitário")
        End If
        If IsDBNull(MyDR("vendedor")) Then
            _movimentoOff.vendedor = 0
        Else
            _movimentoOff.vendedor = MyDR("vendedor")
        End If

        Return _movimentoOff
    End Function

End Class

Public Class Movimento

    Public Function ConsultarMovimentoPorNumDoc(NúmeroDocumento As String, codpro As String)
        ' This lookup runs against ConnectionString and is also filtered by product code. The
        ' arguments are bound in the order numdoc, codpro, matching the placeholders.
        MySql = "select * from Movimento where numdoc=? and tipo='S' and codpro =?"
        Return Consultar(MySql, NúmeroDocumento, codpro)
    End Function
    Public Function ConsultarMovimentoPorData(Data As Date)
        ' The date goes into the SQL as its default text form between quotes, unlike MovimentoOFF,
        ' which reorders the parts into a # literal.
        MySql = "select * from Movimento where data='" & Data & "'"
        Return Consultar(MySql)
    End Function

    Private Function Consultar(ByVal mysql As String, ByVal ParamArray parametros() As Object) As List(Of Model.Movimento)
        ' Apart from the connection string, this Consultar and its AtualizaCampos mirror those of
        ' MovimentoOFF, so any change to the column mapping has to be made in both classes.
        Conexao = New OleDbConnection(ConnectionString)
        cmd = New OleDbCommand(mysql, Conexao)
        For Each parametro As Object In parametros
            cmd.Parameters.AddWithValue("?", If(parametro, ""))
        Next
        Try
            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.HasRows Then
                Dim _movimento As New List(Of Pdv.Model.Movimento)
                Do While MyDR.Read() = True
                    _movimento.Add(AtualizaCampos())
                Loop
                Return _movimento
            Else
                Return Nothing
            End If
        Catch ex As System.Exception
            MsgBox("Erro: " & Err.Description)
            Return Nothing
        Finally

            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try
    End Function

    Private Function AtualizaCampos()
        Dim _movimentoOff As New Model.Movimento
        _movimentoOff.acrescimo = MyDR("acrescimo")
        If IsDBNull(MyDR("atualizado")) Then
            _movimentoOff.atualizado = "N"
        Else
            _movimentoOff.atualizado = MyDR("atualizado")
        End If
        If IsDBNull(MyDR("cliente")) Then
            _movimentoOff.cliente = " "
        Else
            _movimentoOff.cliente = MyDR("cliente")
        End If
        If IsDBNull(MyDR("clifor")) Then
            _movimentoOff.CliFor = "0"
        Else
            _movimentoOff.CliFor = MyDR("clifor")
        End If
        If IsDBNull(MyDR("codpro")) Then
            _movimentoOff.CodPro = "0"
        Else
            _movimentoOff.CodPro = MyDR("codpro")
        End If
        If IsDBNull(MyDR("custo")) Then
            _movimentoOff.Custo = "0"
        Else
            _movimentoOff.Custo = MyDR("custo")
        End If
        If IsDBNull(MyDR("desconto")) Then
            _movimentoOff.desconto = "0"
        Else
            _movimentoOff.desconto = MyDR("desconto")
        End If
        _movimentoOff.Data = MyDR("data")
        If IsDBNull(MyDR("hora")) Then
            _movimentoOff.Hora = Nothing
        Else
            _movimentoOff.Hora = MyDR("hora")
        End If
        _movimentoOff.lançamento = MyDR("lançamento")
        _movimentoOff.NumDoc = MyDR("numdoc")
        _movimentoOff.qte = MyDR("qte")
        If IsDBNull(MyDR("qteanterior")) Then
            _movimentoOff.qteAnterior = 0
        Else
            _movimentoOff.qteAnterior = MyDR("qteanterior")
        End If
        If IsDBNull(MyDR("referência")) Then
            _movimentoOff.referência = " "
        Else
            _movimentoOff.referência = MyDR("referência")
        End If

        If IsDBNull(MyDR("tipo")) Then
            _movimentoOff.tipo = " "
        Else
            _movimentoOff.tipo = MyDR("tipo")
        End If
        If IsDBNull(MyDR("valunitário")) Then
            _movimentoOff.ValUnitário = 0
        Else
            _movimentoOff.ValUnitário = MyDR("valunitário")
        End If
        If IsDBNull(MyDR("vendedor")) Then
            _movimentoOff.vendedor = 0
        Else
            _movimentoOff.vendedor = MyDR("vendedor")
        End If

        Return _movimentoOff
    End Function

End Class
End Namespace
