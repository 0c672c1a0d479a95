' Looks up the raw-material rows of one product code and maps each one to a Model.MatériaPrima.
' Consultar binds the parameter and walks the reader. AtualizaCampos maps whichever row the shared
' MyDR is on, so it only works inside Consultar's read loop. When no row matches, the result is
' Nothing, not an empty list.
Imports System.Data.OleDb
Imports Pdv.Model
Namespace Pdv.DAO
Public Class MatériaPrima

    Public Function ConsultarMátériaPrimaPorCódigo(CódigoProduto As String)

        MySql = "select * from ProdutoMat where codpro= ? order by matprima  "

        Return Consultar(MySql, Trim$(CódigoProduto))

    End Function

    Private Function Consultar(ByVal mysql As String, ByVal ParamArray parametros() As Object)

        Conexao = New OleDbConnection(ConnectionString)
        cmd = New OleDbCommand(mysql, Conexao)
        For Each parametro As Object In parametros
            ' OleDb binds "?" placeholders by position, so the arguments must follow the order of
            ' the placeholders. A Nothing argument is sent as an empty string.
            cmd.Parameters.AddWithValue("?", If(parametro, ""))
        Next
        Try
            cmd.Connection.Open()

            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Dim _matéria As New List(Of Pdv.Model.MatériaPrima)

            If MyDR.HasRows Then
                Do While MyDR.Read() = True
                    ws_erro = 0
                    _matéria.Add(AtualizaCampos())
                Loop
                Return _matéria
            Else
                Return Nothing
            End If

        Catch ex As System.Exception
            MsgBox("Erro: " & Err.Description)
        Finally
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try


    End Function
    Private Function AtualizaCampos()

        ' Qte is rounded to two decimals by formatting it and parsing it back, so 1.257 becomes
        ' 1.26.
        Return New Model.MatériaPrima() With {
           .Codpro = MyDR("codpro"),
           .MatPrima = MyDR("matprima"),
           .Qte = CDec(FormatNumber(MyDR("qte"), 2))
        }

    End Function
End Class
End Namespace
