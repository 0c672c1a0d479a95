' Adds up the payments of one order by payment type. It joins caixa to formapagto where the
' payment description matches, then adds each row's value to one of four shared totals: cash,
' credit card, cheque or other. A row whose Tipo is none of these is skipped. The totals are only
' ever added to here, so calling this twice for one order doubles them unless they are zeroed
' first.
Imports System.Data.OleDb
Namespace Pdv
Public Class cTotais_e_FormasPagto

    Public Sub Relaciona_FormasPagto_e_Valores(ByVal PedNum As String)

        Try


            Conexao = New OleDbConnection(ConnectionString)
            If Conexao.State = ConnectionState.Closed Then
                Conexao.Open()
            End If

            ' Every payment row is read, so two equal payments by one method both count.
            Sql = "SELECT Recebimento, c.valor as valor, Tipo " _
            & "FROM caixa c, formapagto WHERE pedidos = ? " _
            & " And DescriçãoPagto = Recebimento"

            cmd = New OleDbCommand(Sql, Conexao)
            cmd.Parameters.AddWithValue("@PedNum", PedNum)
            MyDR = cmd.ExecuteReader
            While MyDR.Read


                ' Example: two DIN rows of 10 and 5 raise Dinheiro_SAT by 15.
                Select Case MyDR.Item("Tipo")

                    Case "DIN"
                        Dinheiro_SAT = Dinheiro_SAT + MyDR.Item("valor")

                    Case "CTC"
                        CartaoCredito_SAT = CartaoCredito_SAT + MyDR.Item("valor")


                    Case "CHE"
                        Cheque_SAT = Cheque_SAT + MyDR.Item("valor")

                    Case "OUT"
                        Outros_SAT = Outros_SAT + MyDR.Item("valor")

                End Select

            End While


        Catch ex As Exception
            ' Totals already added before an error are kept.
            MsgBox(" Function Relaciona FormasPagto e Valores " & ex.Message)
        Finally
            If Conexao.State = ConnectionState.Open Then Conexao.Close()
            If MyDR IsNot Nothing Then MyDR.Close()
        End Try


    End Sub

End Class
End Namespace
