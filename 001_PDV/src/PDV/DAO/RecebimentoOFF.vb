' Loads receivable title rows from the Recebimento table through the connection in
' ConnectionStringOFF, returning lists of Model.Recebimento filtered by issue date or origin
' document. Each query sets the shared MySql and calls Consultar, which fills the shared MyDR
' reader and builds one object per row through AtualizaCampos. If there are no rows or a failure
' occurs, the result is Nothing rather than an empty list.
Imports System.Data.OleDb
Imports Pdv.Model


Namespace Pdv.DAO
Public Class RecebimentoOFF

    ''' <summary>
    ''' Rearranges dd/mm/yyyy input into yyyy/mm/dd using characters 7-10, 4-5 and 1-2. It always
    ''' uses the # date-literal syntax, with no check on the database type.
    ''' </summary>
    Public Function ConsultarTituloPorEmissão(data As Object)
        MySql = "select * from Recebimento where emissao=#" & Mid(data, 7, 4) & "/" & Mid(data, 4, 2) & "/" & Mid(data, 1, 2) & "#" & " order by numerotitulo "
        Return Consultar(MySql)
    End Function

    Public Function ConsultarTituloPorDocumento(documento)
        ' The ? is bound positionally to documento; results are ordered by title number.
        MySql = "select * from Recebimento where numorigem=? order by numerotitulo "
        Return Consultar(MySql, documento)
    End Function

    ''' <summary>
    ''' Values bind to the ? marks by position, and each one is concatenated with "" so that Nothing
    ''' is sent as an empty string. An exception shows a message box and yields Nothing, the same
    ''' result as an empty reader.
    ''' </summary>
    Private Function Consultar(mysql As String, ParamArray valores() As Object)
        Conexao = New OleDbConnection(ConnectionStringOFF)
        cmd = New OleDbCommand(mysql, Conexao)
        For Each valor As Object In valores
            cmd.Parameters.AddWithValue("?", CStr(valor & ""))
        Next
        Try
            cmd.Connection.Open()
            ' CloseConnection releases the connection along with the reader. Finally closes it on
            ' any path where it is still open.
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.HasRows Then
                Dim Retorno As New List(Of Model.Recebimento)
                While MyDR.Read
                    ' AtualizaCampos depends on MyDR already being positioned on a row by Read.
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
    ''' Maps the current MyDR row, replacing DBNull with 0 for numeric fields and "" for text
    ''' fields. Required columns such as numerotitulo, valor and obs are copied directly, and any
    ''' exception they raise is handled by Consultar's Catch.
    ''' </summary>
    Private Function AtualizaCampos() As Object
        Dim Recebimento = New Model.Recebimento
        Recebimento.NumeroTitulo = MyDR("numerotitulo")
        Recebimento.IdCliente = MyDR("idcliente")
        Recebimento.Tipo = MyDR("tipo")
        Recebimento.Emissao = MyDR("emissao")
        Recebimento.Valor = MyDR("valor")
        Recebimento.Vencimento = MyDR("vencimento")
        ' pagamento and validadedesconto are assigned only when present; otherwise they keep the
        ' model's default.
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
        ' The accented contábil column is text, separate from the numeric contabil column read
        ' later.
        If IsDBNull(MyDR("contábil")) Then
            Recebimento.Contábil = ""
        Else
            Recebimento.Contábil = MyDR("contábil")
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
