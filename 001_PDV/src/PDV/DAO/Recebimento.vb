' Reads receivable title rows from the Recebimento table into lists of Model.Recebimento, filtered
' by issue date, origin document, title number, origin number or bank number. Each public query
' writes its SQL into the shared MySql variable and passes it, with any positional values, to
' Consultar. Consultar opens a connection, runs a reader into the shared MyDR and calls
' AtualizaCampos once per row. When nothing matches or an error occurs, every query returns
' Nothing instead of an empty list.
Imports System.Data.OleDb
Imports Pdv.Model

Namespace Pdv.DAO
Public Class Recebimento

    ''' <summary>
    ''' Expects data as dd/mm/yyyy: characters 7-10 supply the year, 4-5 the month and 1-2 the day,
    ''' which are reordered to yyyy/mm/dd. When TipoBcoDados is "SQL" the date is quoted as a
    ''' string; otherwise it uses the # delimiters of an Access date literal. Because the date is
    ''' built into the text, Consultar receives no values.
    ''' </summary>
    Public Function ConsultarTituloPorEmissão(data As Object)
        If TipoBcoDados = "SQL" Then
            MySql = "select * from Recebimento where emissao='" & Mid(data, 7, 4) & "/" & Mid(data, 4, 2) & "/" & Mid(data, 1, 2) & "'" & " order by numerotitulo "
        Else
            MySql = "select * from Recebimento where emissao=#" & Mid(data, 7, 4) & "/" & Mid(data, 4, 2) & "/" & Mid(data, 1, 2) & "#" & " order by numerotitulo "
        End If
        Return Consultar(MySql)
    End Function

    Public Function ConsultarTituloPorDocumento(documento)
        MySql = "select * from Recebimento where numorigem=? order by numerotitulo "
        Return Consultar(MySql, documento)
    End Function

    ''' <summary>
    ''' The client code is concatenated into the text and the title number fills the only ?
    ''' placeholder, so Consultar gets exactly one value. The two methods below follow the same
    ''' pattern.
    ''' </summary>
    Public Function ConsultarTítuloPorNúmero(CódigoDoCliente As Integer, NúmeroDoTítulo As String)
        MySql = "select * from Recebimento where numerotitulo=? and idcliente=" & CódigoDoCliente & " order by numerotitulo "
        Return Consultar(MySql, NúmeroDoTítulo)
    End Function
    Public Function ConsultarTítuloPorNúmeroOrigem(CódigoDoCliente As Integer, NúmeroOrigem As String)
        MySql = "select * from Recebimento where numorigem=? and idcliente=" & CódigoDoCliente & " order by numerotitulo "
        Return Consultar(MySql, NúmeroOrigem)
    End Function
    Public Function ConsultarTítuloPorNúmerobanco(CódigoDoCliente As Integer, NúmeroBanco As String)
        MySql = "select * from Recebimento where NúmeroBanco=? and idcliente=" & CódigoDoCliente & " order by numerotitulo "
        Return Consultar(MySql, NúmeroBanco)
    End Function

    ''' <summary>
    ''' OleDb binds parameters by position and ignores their names, so valores must follow the order
    ''' of the ? marks. Appending "" before CStr sends a Nothing value as an empty string. The
    ''' result is a list with at least one item, or Nothing when there are no rows or any exception
    ''' occurs (after a message box), so callers should test for Nothing rather than for an empty
    ''' list.
    ''' </summary>
    Private Function Consultar(mysql As String, ParamArray valores() As Object)
        Conexao = New OleDbConnection(ConnectionString)
        cmd = New OleDbCommand(mysql, Conexao)
        For Each valor As Object In valores
            cmd.Parameters.AddWithValue("?", CStr(valor & ""))
        Next
        Try
            cmd.Connection.Open()
            ' CloseConnection closes the connection together with the reader. The Finally block
            ' still closes the connection on any path where it remains open.
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.HasRows Then
                Dim Retorno As New List(Of Model.Recebimento)
                While MyDR.Read
                    ' AtualizaCampos reads whatever row MyDR is positioned on, so it is only valid
                    ' after Read has returned True.
                    Retorno.Add(AtualizaCampos)
                End While
                Return Retorno
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
            Return Nothing
        Finally
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
        End Try
    End Function

    ''' <summary>
    ''' Nullable numeric columns fall back to 0 and nullable text columns to "". The columns
    ''' numerotitulo, idcliente, tipo, emissao, valor, vencimento and obs are copied without a
    ''' DBNull check.
    ''' </summary>
    Private Function AtualizaCampos() As Object
        Dim Recebimento = New Model.Recebimento
        Recebimento.NumeroTitulo = MyDR("numerotitulo")
        Recebimento.IdCliente = MyDR("idcliente")
        Recebimento.Tipo = MyDR("tipo")
        Recebimento.Emissao = MyDR("emissao")
        Recebimento.Valor = MyDR("valor")
        Recebimento.Vencimento = MyDR("vencimento")
        ' If pagamento is null, the property keeps the default from Model.Recebimento.
        ' validadedesconto below follows the same rule.
        If IsDBNull(MyDR("pagamento")) = False Then
            Recebimento.Pagamento = MyDR("pagamento")
        End If
        If IsDBNull(MyDR("valorpago")) Then
            Recebimento.ValorPago = 0
        Else
            Recebimento.ValorPago = MyDR("valorpago")
        End If
        If IsDBNull(MyDR("desconto")) Then
            Recebimento.Desconto = 0
        Else
            Recebimento.Desconto = MyDR("desconto")
        End If
        If IsDBNull(MyDR("validadedesconto")) = False Then
            Recebimento.ValidadeDesconto = MyDR("validadedesconto")
        End If
        If IsDBNull(MyDR("acrescimo")) Then
            Recebimento.Acrescimo = 0
        Else
            Recebimento.Acrescimo = MyDR("acrescimo")
        End If


        Recebimento.Obs = MyDR("obs")
        If IsDBNull(MyDR("banco")) Then
            Recebimento.banco = ""
        Else
            Recebimento.banco = MyDR("banco")
        End If
        If IsDBNull(MyDR("agencia")) Then
            Recebimento.Agencia = ""
        Else
            Recebimento.Agencia = MyDR("agencia")
        End If
        If IsDBNull(MyDR("conta")) Then
            Recebimento.conta = ""
        Else
            Recebimento.conta = MyDR("conta")
        End If
        If IsDBNull(MyDR("vendedor")) Then
            Recebimento.vendedor = 0
        Else
            Recebimento.vendedor = MyDR("vendedor")
        End If
        If IsDBNull(MyDR("numbanco")) Then
            Recebimento.NumBanco = ""
        Else
            Recebimento.NumBanco = MyDR("numbanco")
        End If
        If IsDBNull(MyDR("numorigem")) Then
            Recebimento.NumOrigem = ""
        Else
            Recebimento.NumOrigem = MyDR("numorigem")
        End If
        If IsDBNull(MyDR("flag")) Then
            Recebimento.flag = ""
        Else
            Recebimento.flag = MyDR("flag")
        End If


        If IsDBNull(MyDR("Ccusto")) Then
            Recebimento.CCusto = 0
        Else
            Recebimento.CCusto = (MyDR("Ccusto"))
        End If
        ' contábil (with the accent) is read as text defaulting to "". contabil further down is a
        ' separate column that defaults to 0.
        If IsDBNull(MyDR("contábil")) Then
            Recebimento.contábil = ""
        Else
            Recebimento.contábil = MyDR("contábil")
        End If
        If IsDBNull(MyDR("bordero")) Then
            Recebimento.bordero = ""
        Else
            Recebimento.bordero = MyDR("bordero")
        End If

        If IsDBNull(MyDR("codrepres")) Then
            Recebimento.CodRepres = 0
        Else
            Recebimento.CodRepres = MyDR("codrepres")
        End If
        If IsDBNull(MyDR("comissrepres")) Then
            Recebimento.comissRepres = 0
        Else
            Recebimento.comissRepres = MyDR("comissrepres")
        End If
        If IsDBNull(MyDR("comissvend")) Then
            Recebimento.comissVend = 0
        Else
            Recebimento.comissVend = MyDR("comissvend")
        End If

        If IsDBNull(MyDR("contabil")) Then
            Recebimento.contabil = 0
        Else
            Recebimento.contabil = MyDR("contabil")
        End If

        If IsDBNull(MyDR("notafiscal")) Then
            Recebimento.notafiscal = 0
        Else
            Recebimento.notafiscal = MyDR("notafiscal")
        End If

        If IsDBNull(MyDR("parcela")) Then
            Recebimento.parcela = 0
        Else
            Recebimento.parcela = MyDR("parcela")
        End If


        If IsDBNull(MyDR("codbarras")) Then
            Recebimento.codbarras = ""
        Else
            Recebimento.codbarras = MyDR("codbarras")
        End If


        Return Recebimento
    End Function


End Class
End Namespace
