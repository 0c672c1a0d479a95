Imports System.Data.OleDb
Imports Pdv.Model
Namespace Pdv.DAO
Public Class Creditos
    Public Function consultarCreditoPorRGM(RGM As Double)
        ' SUM without GROUP BY always yields one row, so when this RGM has no credits the result
        ' is DBNull rather than Nothing, and callers must test for both.
        MySql = "select sum(saldo) as saldo from creditos where a_rgm= " & RGM

        Return ConsultarSaldo(MySql)
    End Function
    Public Function AtualizarSaldoPorRGM(RGM As Double, Saldo As Decimal)
        ' The balance is the sum of the rows: the row with the highest lançamento, the one the
        ' sale debits, takes the difference, so consultarCreditoPorRGM then returns Saldo. The
        ' comma becomes a dot so a culture-formatted 12,50 is sent as '12.50'.
        MySql = " update Creditos set saldo = saldo + " & Saldo.ToString.Replace(",", ".") & " - (select sum(saldo) from creditos where a_rgm= " & RGM & ") where a_rgm= " & RGM & " and lançamento = (select max(lançamento) from creditos where a_rgm= " & RGM & ")"
        ' An UPDATE returns no rows, so this yields Nothing on success; an error is shown and
        ' then raised to the caller.
        Return Consultar(MySql)
    End Function
    Private Function Consultar(mysql As String)

        ConexaoSQL = New OleDbConnection(ConnectionStringSaldo)
        cmd = New OleDbCommand(mysql, ConexaoSQL)
        Try
            'abre conexao com o banco
            cmd.Connection.Open()


            'cria a dataReader passando pra ela o comando a ser executado no banco
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            'if ternario caso seja encontrado algo na consulta
            If MyDR.Read Then
                Return AtualizaCampos()
            Else
                Return Nothing
            End If

        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
            Throw
        Finally
            ' Return values inside Try are read before this Finally closes the connection.
            If ConexaoSQL.State = ConnectionState.Open Then
                ConexaoSQL.Close()
            End If
        End Try
    End Function
    Private Function ConsultarSaldo(mysql As String)

        ConexaoSQL = New OleDbConnection(ConnectionStringSaldo)
        cmd = New OleDbCommand(mysql, ConexaoSQL)
        Try
            'abre conexao com o banco
            cmd.Connection.Open()


            'cria a dataReader passando pra ela o comando a ser executado no banco
            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            'if ternario caso seja encontrado algo na consulta
            If MyDR.Read Then
                Return MyDR("SALDO")
            Else
                Return Nothing
            End If

        Catch ex As Exception
            MsgBox("Erro: " & Err.Description)
            Throw
        Finally
            If ConexaoSQL.State = ConnectionState.Open Then
                ConexaoSQL.Close()
            End If
        End Try
    End Function
    Private Function AtualizaCampos()
        Dim credito As New Model.Creditos

        credito.a_rgm = MyDR("a_rgm")
        credito.lançamento = MyDR("lançamento")
        credito.transaction_id = MyDR("transaction_id")
        credito.a_id = MyDR("a_id")
        credito.user_id = MyDR("user_id")
        credito.a_rgm = MyDR("a_rgm")
        credito.data = MyDR("data")
        credito.credito = MyDR("credito")
        credito.saldo = MyDR("saldo")
        credito.datamov = MyDR("datamov")
        credito.SaldoAnterior = MyDR("saldoanterior")


        Return credito
    End Function


End Class
End Namespace
