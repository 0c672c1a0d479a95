' Loads caixa rows into Model.Caixa objects. The by-date and by-document queries read the offline
' database through ConnectionStringOFF, and the batch query uses the main ConnectionString. Each
' query builds its SQL in the shared MySql, runs it on the shared Conexao and cmd, and maps each
' row of the shared MyDR through a field-mapping function that reads MyDR's current row. Results
' come back as an untyped Object: a List(Of Model.Caixa) when rows exist, and Nothing when there
' are none or when an error occurs. Callers must therefore test for Nothing rather than for an
' empty list.
Imports System.Data.OleDb
Imports System.Globalization
Imports Pdv.Model

Namespace Pdv.DAO
Public Class CaixaOFF

    Public Function ConsultarCaixaPorData(ByVal Data As String)
        Dim dia As Date
        ' Expects "dd/MM/yyyy" text. Day, month and year are taken from characters 1–2, 4–5 and
        ' 7–10 and reordered as yyyy/MM/dd for an exact invariant-culture parse, so any other
        ' layout is rejected with a message.
        If Not Date.TryParseExact(Mid(Data, 7, 4) & "/" & Mid(Data, 4, 2) & "/" & Mid(Data, 1, 2), "yyyy/MM/dd", CultureInfo.InvariantCulture, DateTimeStyles.None, dia) Then
            MsgBox("Erro: data inválida.")
            Return Nothing
        End If
        MySql = "select * from caixa where data =?" & " order by documento"
        Return Consultar(MySql, dia)
    End Function

    Public Function ConsultarCaixaPorDocumento(ByVal Documento As String)
        MySql = "select * from caixa where documento =?" & " order by documento"
        ' A Nothing argument is replaced with an empty string so the parameter always carries a
        ' value.
        Return Consultar(MySql, If(Documento, ""))
    End Function

    ''' <summary>
    ''' Adds one positional "?" parameter per argument, in the order they are passed, so the
    ''' arguments must match the placeholders in the SQL.
    ''' </summary>
    Private Function Consultar(ByVal mysql As String, ByVal ParamArray parametros() As Object)
        Conexao = New OleDbConnection(pdvmodulo.ConnectionStringOFF)
        cmd = New OleDbCommand(mysql, Conexao)
        For Each parametro As Object In parametros
            cmd.Parameters.AddWithValue("?", parametro)
        Next
        Try
            cmd.Connection.Open()
            ' CloseConnection ties the connection to the reader. Either closing the reader or the
            ' Finally block releases the connection.
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.HasRows Then
                Dim lst As New List(Of Model.Caixa)
                ' Each Read moves MyDR to the next row, and AtualizaCampos copies whatever row is
                ' current at that moment.
                Do While MyDR.Read
                    lst.Add(AtualizaCampos())
                Loop
                Return lst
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
    ''' Takes ready-made SQL with no parameters and fills only the recebimento and valor fields of
    ''' each object.
    ''' </summary>
    Private Function ConsultarLoteRecebimentos(ByVal mysql As String)
        Conexao = New OleDbConnection(pdvmodulo.ConnectionString)
        cmd = New OleDbCommand(mysql, Conexao)
        Try
            cmd.Connection.Open()
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            If MyDR.HasRows Then
                Dim lst As New List(Of Model.Caixa)
                Do While MyDR.Read
                    lst.Add(AtualizaCamposLoteRecebimentos())
                Loop
                Return lst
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
    ''' Database nulls become "" for text fields and Nothing for data and valor. A null operador
    ''' becomes "0".
    ''' </summary>
    Private Function AtualizaCampos()
        Dim obj As New Model.Caixa

        If IsDBNull(MyDR.Item("data")) Then
            obj.data = Nothing
        Else
            obj.data = MyDR.Item("data")
        End If

        If IsDBNull(MyDR.Item("DC")) Then
            obj.DC = ""
        Else
            obj.DC = MyDR.Item("DC")
        End If

        If IsDBNull(MyDR.Item("recebimento")) Then
            obj.Recebimento = ""
        Else
            obj.Recebimento = MyDR.Item("recebimento")
        End If

        If IsDBNull(MyDR.Item("documento")) Then
            obj.documento = ""
        Else
            obj.documento = MyDR.Item("documento")
        End If

        If IsDBNull(MyDR.Item("valor")) Then
            obj.valor = Nothing
        Else
            obj.valor = MyDR.Item("valor")
        End If

        If IsDBNull(MyDR.Item("pedidos")) Then
            obj.pedidos = ""
        Else
            obj.pedidos = MyDR.Item("pedidos")
        End If

        If IsDBNull(MyDR.Item("obs")) Then
            obj.Obs = ""
        Else
            obj.Obs = MyDR.Item("obs")
        End If

        If IsDBNull(MyDR.Item("movto")) Then
            obj.Movto = ""
        Else
            obj.Movto = MyDR.Item("movto")
        End If


        If IsDBNull(MyDR.Item("operador")) Then
            obj.operador = "0"
        Else
            obj.operador = MyDR.Item("operador")
        End If

        Return obj
    End Function

    Private Function AtualizaCamposLoteRecebimentos()
        Dim obj As New Model.Caixa


        If IsDBNull(MyDR.Item("recebimento")) Then
            obj.Recebimento = ""
        Else
            obj.Recebimento = MyDR.Item("recebimento")
        End If

        If IsDBNull(MyDR.Item("valor")) Then
            obj.valor = Nothing
        Else
            obj.valor = MyDR.Item("valor")
        End If

        Return obj
    End Function

End Class
End Namespace
