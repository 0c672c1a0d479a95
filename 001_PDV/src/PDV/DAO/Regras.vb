Imports Pdv.Model
Imports System.Data.OleDb

Namespace Pdv.DAO
Public Class Regras

    ''' <summary>
    ''' Returns every sittributaria row matching the given natureza, pessoa and situation code,
    ''' limited to estado 'SP' and sorted by cfop, as a list of Model.Regras. It returns Nothing
    ''' when no row matches or the query fails.
    ''' </summary>
    Public Function ConsultarRegraPorNatureza(ByVal Natureza As String, ByVal Pessoa As String, ByVal cst As String)
        ' OLE DB placeholders are positional, so the values passed to consultar must stay in the
        ' order natureza, pessoa, sittributaria.
        MySql = "select * from sittributaria  where natureza= ? and pessoa =? and estado ='SP' and sittributaria=?  order by cfop  "

        ' Only Natureza is trimmed before binding, so leading or trailing spaces in Pessoa or cst
        ' take part in the comparison.
        Return consultar(MySql, Trim(Natureza), Pessoa, cst)
    End Function

    ''' <summary>
    ''' Opens a new connection with ConnectionStringNFe, binds each argument in order and turns
    ''' every row into a Model.Regras through AtualizaCampos. After an exception, a message box is
    ''' shown and the function ends without a Return, so the caller gets Nothing.
    ''' </summary>
    Private Function consultar(ByVal mysql As String, ByVal ParamArray parametros() As Object)
        conexaoNfe = New OleDbConnection(ConnectionStringNFe)
        cmd = New OleDbCommand(mysql, conexaoNfe)
        For Each parametro As Object In parametros
            ' The "?" name is not used for matching, only the position is. A Nothing argument is
            ' sent as an empty string.
            cmd.Parameters.AddWithValue("?", If(parametro, ""))
        Next
        Try
            cmd.Connection.Open()
            ' The connection closes when the reader closes, and the Finally block also closes it.
            ' All rows must therefore be mapped before the function returns.
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            Dim listagem As New List(Of Model.Regras)

            ' An empty result gives Nothing, not an empty list, so callers must test for Nothing
            ' before iterating.
            If MyDR.HasRows Then
                While MyDR.Read()
                    ws_erro = 0
                    listagem.Add(AtualizaCampos())
                End While
                Return listagem
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
        Finally
            If conexaoNfe.State = ConnectionState.Open Then
                conexaoNfe.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Maps the row the reader is currently on, so it may only be called after MyDR.Read returned
    ''' True. codigoNFE, cfop, estado, natureza and pessoa are read without a null check, and a
    ''' DBNull in any of them raises an error that consultar's Catch handles.
    ''' </summary>
    Private Function AtualizaCampos()

        Dim itempedido As New Model.Regras

        itempedido.codigoNFE = MyDR("codigoNFE")
        itempedido.cfop = MyDR("cfop")
        If IsDBNull(MyDR("cfopEntrada")) Then
            itempedido.cfopEntrada = ""
        Else
            itempedido.cfopEntrada = MyDR("cfopEntrada")
        End If
        If IsDBNull(MyDR("classeEnqIpi")) Then
            itempedido.classeEnqIpi = ""
        Else
            itempedido.classeEnqIpi = MyDR("classeEnqIpi")
        End If
        If IsDBNull(MyDR("codEnqIpi")) Then
            itempedido.codEnqIpi = ""
        Else
            itempedido.codEnqIpi = MyDR("codEnqIpi")
        End If
        If IsDBNull(MyDR("pis")) Then
            itempedido.pis = 0
        Else
            itempedido.pis = MyDR("pis")
        End If
        If IsDBNull(MyDR("cofins")) Then
            itempedido.cofins = 0
        Else
            itempedido.cofins = MyDR("cofins")
        End If
        If IsDBNull(MyDR("compoeTotal")) Then
            ' A null compoeTotal defaults to "S".
            itempedido.compoeTotal = "S"
        Else
            itempedido.compoeTotal = MyDR("compoeTotal")
        End If
        itempedido.estado = MyDR("estado")
        If IsDBNull(MyDR("mensagem1")) Then
            itempedido.mensagem1 = ""
        Else
            itempedido.mensagem1 = MyDR("mensagem1")
        End If
        If IsDBNull(MyDR("mensagem2")) Then
            itempedido.mensagem2 = ""
        Else
            itempedido.mensagem2 = MyDR("mensagem2")
        End If
        itempedido.natureza = MyDR("natureza")
        If IsDBNull(MyDR("opcao1")) Then
            itempedido.opcao1 = ""
        Else
            itempedido.opcao1 = MyDR("opcao1")
        End If
        If IsDBNull(MyDR("opcao2")) Then
            itempedido.opcao2 = ""
        Else
            itempedido.opcao2 = MyDR("opcao2")
        End If
        If IsDBNull(MyDR("operacaoPropria")) Then
            ' Null boolean flags (operacaoPropria, permiteIcms) become False.
            itempedido.operacaoPropria = False
        Else
            itempedido.operacaoPropria = MyDR("operacaoPropria")
        End If
        If IsDBNull(MyDR("permiteIcms")) Then
            itempedido.permiteIcms = False
        Else
            itempedido.permiteIcms = MyDR("permiteIcms")
        End If
        itempedido.pessoa = MyDR("pessoa")
        If IsDBNull(MyDR("regime")) Then
            itempedido.regime = ""
        Else
            itempedido.regime = MyDR("regime")
        End If
        If IsDBNull(MyDR("tipoCofins")) Then
            ' Null tax type codes fall back to fixed defaults: "99" for tipoCofins and tipoPis,
            ' and "50" for sitTribIpi.
            itempedido.tipoCofins = "99"
        Else
            itempedido.tipoCofins = MyDR("tipoCofins")
        End If
        If IsDBNull(MyDR("tipoPis")) Then
            itempedido.tipoPis = "99"
        Else
            itempedido.tipoPis = MyDR("tipoPis")
        End If
        If IsDBNull(MyDR("sitTribIpi")) Then
            itempedido.sitTribIpi = "50"
        Else
            itempedido.sitTribIpi = MyDR("sitTribIpi")
        End If
        If IsDBNull(MyDR("sitTributaria")) Then
            itempedido.sitTributaria = ""
        Else
            itempedido.sitTributaria = MyDR("sitTributaria")
        End If
        If IsDBNull(MyDR("sitTributariaNfe")) Then
            itempedido.sitTributariaNfe = ""
        Else
            itempedido.sitTributariaNfe = MyDR("sitTributariaNfe")
        End If
        Return itempedido

    End Function

End Class
End Namespace
