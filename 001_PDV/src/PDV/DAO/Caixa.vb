' Reads cash-register rows from the caixa table over OleDb and turns them into Model.Caixa lists.
' The public query methods build the SQL text in the shared MySql variable and pass their values
' in placeholder order. They then call one of two private runners, which open a fresh connection,
' read every row and map it with the matching AtualizaCampos method. Both runners return Nothing,
' not an empty list, when no row matches or an error occurs. The data reader is held in the shared
' MyDR, so the mapping methods work only while a runner is reading.
Imports System.Data.OleDb
Imports Pdv.Model

Namespace Pdv.DAO
Public Class Caixa

    Public Function ConsultarCaixaPorData(ByVal Data As String)
        Dim parametros As New List(Of Object)
        ' Both branches build the same query. Data is bound to the first placeholder.
        If TipoBcoDados = "SQL" Then
            MySql = ("select * from caixa where data = ? order by documento")
            parametros.Add(Data)
        Else

            MySql = ("select * from caixa where data = ? order by documento")
            parametros.Add(Data)

        End If
        Return Consultar(MySql, parametros.ToArray())
    End Function
    Public Function ConsultarCaixaPorDataOperador(ByVal Data As String, ByVal operador As String)
        Dim parametros As New List(Of Object)
        If TipoBcoDados = "SQL" Then
            MySql = ("select * from caixa where data = ? and operador=? order by documento")
            parametros.Add(Data)
        Else

            MySql = ("select * from caixa where data = ? and operador=? order by documento")
            parametros.Add(Data)

        End If
        ' Added after the branch so that operador fills the second "?". OleDb binds by position,
        ' not by name.
        parametros.Add(operador)
        Return Consultar(MySql, parametros.ToArray())
    End Function

    Public Function ConsultarCaixaPorDocumento(ByVal Documento As String)
        MySql = ("select * from caixa where documento= ?")
        Return Consultar(MySql, Documento)
    End Function

    Public Function ConsultarCaixaPorDocumentoRecebimento(ByVal Documento As String, ByVal recebimento As String, ByVal Data As String)
        MySql = ("select * from caixa where documento= ? and recebimento =? and data = ?")
        Return Consultar(MySql, Documento, recebimento, Data)
    End Function

    Public Function ConsultarCaixaPorLote(ByVal Data As String)
        ' Returns rows from the given day onward whose documento is neither null nor blank.
        MySql = ("select * from caixa where data >= ?  and documento is not null and documento <> '' order by documento ")

        ' Only the first 10 characters are kept, so a 16-character value that includes a time is
        ' cut down to its date part.
        Return Consultar(MySql, Mid(Data, 1, 10))
    End Function

    Public Function ConsultarCaixaPorRecebimento(ByVal Data As String)
        Dim parametros As New List(Of Object)
        If TipoBcoDados = "SQL" Then
            MySql = ("select recebimento,sum(valor) as valor  from caixa where data = ? and valor >0  group by recebimento order by recebimento   ")
            parametros.Add(Data)
        Else

            ' When ListarRetiras is "N", rows are grouped by recebimento and obs and only positive
            ' values are summed. Otherwise negative amounts are included and obs is left out.
            ' AtualizaCamposLoteRecebimentos checks this same condition to decide whether to read
            ' obs, so the two places must change together.
            If Fu_le_Meuini("PDV", "ListarRetiras", 3).Trim.ToUpper = "N" Then
                MySql = ("select recebimento,obs,sum(valor) as valor  from caixa where data = ?  and valor >0 group by recebimento,obs order by recebimento   ")

            Else
                MySql = ("select recebimento,sum(valor) as valor  from caixa where data = ?  and valor <>0 group by recebimento  order by recebimento  ")

            End If
            parametros.Add(Data)

        End If

        ' The grouped query returns only recebimento, valor and sometimes obs, so it needs the
        ' slimmer mapper rather than Consultar.
        Return ConsultarLoteRecebimentos(MySql, parametros.ToArray())
    End Function
    Public Function ConsultarCaixaPorRecebimentoOperador(ByVal Data As String, ByVal operador As String)
        Dim parametros As New List(Of Object)
        If TipoBcoDados = "SQL" Then
            MySql = ("select recebimento,sum(valor) as valor  from caixa where data = ? and operador =? and valor >0  group by recebimento   ")
            parametros.Add(Data)
        Else
            MySql = ("select recebimento,sum(valor) as valor  from caixa where data = ?  and operador =? and valor >0 group by recebimento   ")
            parametros.Add(Data)
        End If
        ' Bound after Data, so it matches the operador placeholder.
        parametros.Add(operador)
        Return ConsultarLoteRecebimentos(MySql, parametros.ToArray())
    End Function

    Public Function ConsultarCaixaPorLançamento()
        ' Returns the single row with the latest data. When several rows share that date, which
        ' one comes back is not defined by the query.
        MySql = ("select top 1 *  from caixa order by data desc    ")
        Return Consultar(MySql)
    End Function
    Public Function ConsultarCaixaPorNúmeroLançamento(ByVal Lançamento As Double)
        MySql = ("select *  from caixa where lançamento =" & Lançamento)
        Return Consultar(MySql)
    End Function

    ''' <summary>
    ''' Runs a query whose columns match AtualizaCampos. Each value in valores is bound in order to
    ''' the next "?", and the name given to AddWithValue is ignored. On failure it shows a message
    ''' box and returns Nothing, so callers see the same result as for no rows.
    ''' </summary>
    Private Function Consultar(ByVal comandoSql As String, ByVal ParamArray valores() As Object)
        Conexao = New OleDbConnection(ConnectionString)
        cmd = New OleDbCommand(comandoSql, Conexao)
        For Each valor As Object In valores
            cmd.Parameters.AddWithValue("?", valor)
        Next

        Try
            cmd.Connection.Open()

            ' CloseConnection ties the connection's life to the reader. The Finally block below
            ' still closes it if it is open.
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            If MyDR.HasRows Then
                Dim teste As New List(Of Model.Caixa)
                While MyDR.Read()
                    ' AtualizaCampos reads the current row of the shared MyDR, so it must run
                    ' inside this Read loop.
                    teste.Add(AtualizaCampos)
                End While

                Return teste
            Else
                Return Nothing
            End If

        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
            Return Nothing
        Finally
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try


    End Function

    ''' <summary>
    ''' Same flow as Consultar, but each row is mapped with AtualizaCamposLoteRecebimentos for the
    ''' grouped recebimento queries.
    ''' </summary>
    Private Function ConsultarLoteRecebimentos(ByVal comandoSql As String, ByVal ParamArray valores() As Object)
        Conexao = New OleDbConnection(ConnectionString)
        cmd = New OleDbCommand(comandoSql, Conexao)
        For Each valor As Object In valores
            cmd.Parameters.AddWithValue("?", valor)
        Next

        Try
            cmd.Connection.Open()

            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            If MyDR.HasRows Then
                Dim teste As New List(Of Model.Caixa)
                While MyDR.Read()
                    teste.Add(AtualizaCamposLoteRecebimentos)
                End While

                Return teste
            Else
                Return Nothing
            End If

        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
            Return Nothing
        Finally
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try


    End Function

    ''' <summary>
    ''' Builds one Model.Caixa from the current MyDR row, replacing each null with a default. Text
    ''' fields get "", valor gets 0, data gets Nothing, and operador and autorização get "0". Every
    ''' column named here must be in the query, or the lookup throws. That holds for the select *
    ''' queries.
    ''' </summary>
    Private Function AtualizaCampos()

        Dim pr As New Model.Caixa

        If IsDBNull(MyDR("data")) Then
            pr.data = Nothing
        Else
            pr.data = MyDR("data")
        End If

        If IsDBNull(MyDR("DC")) Then
            pr.DC = ""
        Else
            pr.DC = MyDR("DC")
        End If

        If IsDBNull(MyDR("recebimento")) Then
            pr.Recebimento = ""
        Else
            pr.Recebimento = MyDR("recebimento")
        End If

        If IsDBNull(MyDR("documento")) Then
            pr.documento = ""
        Else
            pr.documento = MyDR("documento")
        End If

        If IsDBNull(MyDR("valor")) Then
            pr.valor = 0
        Else
            pr.valor = MyDR("valor")
        End If

        If IsDBNull(MyDR("pedidos")) Then
            pr.pedidos = ""
        Else
            pr.pedidos = MyDR("pedidos")
        End If
        If IsDBNull(MyDR("obs")) Then
            pr.Obs = ""
        Else
            pr.Obs = MyDR("obs")
        End If
        If IsDBNull(MyDR("movto")) Then
            pr.Movto = ""
        Else
            pr.Movto = MyDR("movto")
        End If
        If IsDBNull(MyDR("operador")) Then
            pr.operador = "0"
        Else
            pr.operador = MyDR("operador")
        End If

        If IsDBNull(MyDR("credenciadora")) Then
            pr.Credenciadora = ""
        Else
            pr.Credenciadora = MyDR("credenciadora")
        End If

        If IsDBNull(MyDR("autorização")) Then
            pr.Autorização = "0"
        Else
            pr.Autorização = MyDR("autorização")
        End If

        Return pr

    End Function

    ''' <summary>
    ''' Maps a grouped row, reading only recebimento and valor and, when the query included it, obs.
    ''' </summary>
    Private Function AtualizaCamposLoteRecebimentos()

        Dim pr As New Model.Caixa


        If IsDBNull(MyDR("recebimento")) Then
            pr.Recebimento = ""
        Else
            pr.Recebimento = MyDR("recebimento")
        End If

        If IsDBNull(MyDR("valor")) Then
            pr.valor = 0
        Else
            pr.valor = MyDR("valor")
        End If



        ' Repeats the condition from ConsultarCaixaPorRecebimento. Reading obs when the query did
        ' not select it would throw.
        If TipoBcoDados <> "SQL" AndAlso Fu_le_Meuini("PDV", "ListarRetiras", 3).Trim.ToUpper = "N" Then
            If IsDBNull(MyDR("obs")) Then
                pr.Obs = ""
            Else
                pr.Obs = MyDR("Obs")
            End If
        End If


        Return pr

    End Function




End Class
End Namespace
