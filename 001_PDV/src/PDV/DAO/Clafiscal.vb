' Looks up one row of the clafiscal table by code or by description and maps it to a
' Model.Clafiscal. Both public methods pass their SQL and value to Consultar, which binds the
' value to the single placeholder. Consultar reads at most the first row and maps it with
' AtualizaCampos through the shared MyDR reader. When nothing matches, it returns a blank object
' with Ipi and Iva set to 0 instead of Nothing. Errors are rethrown to the caller rather than
' shown.
Imports System.Data.OleDb
Namespace Pdv.DAO
Public Class Clafiscal

    Public Function ConsultarClafiscalPorCódigo(ByVal códigodaclassificação As String)
        MySql = ("select * from clafiscal where codigo= ?")

        Return Consultar(MySql, códigodaclassificação)
    End Function

    Public Function ConsultarClafiscalPorDescrição(ByVal DescriçãoDaclassificação As String)
        MySql = ("select * from clafiscal where descricao= ?")
        Return Consultar(MySql, DescriçãoDaclassificação)

    End Function

    ''' <summary>
    ''' Only the first matching row is used, even if several match. The connection is closed in
    ''' Finally whether the read succeeds or fails.
    ''' </summary>
    Private Function Consultar(ByVal comandoSql As String, ByVal valor As String)
        Conexao = New OleDbConnection(ConnectionString)
        cmd = New OleDbCommand(comandoSql, Conexao)
        cmd.Parameters.AddWithValue("?", valor)

        Try
            cmd.Connection.Open()

            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            If MyDR.Read() Then
                Return AtualizaCampos()
            Else
                ' A default object is returned so callers can read Ipi and Iva without checking
                ' for Nothing.
                Dim teste As New Model.Clafiscal
                teste.Ipi = 0
                teste.Iva = 0
                Return teste
            End If

        Catch ex As Exception
            ' Unlike the caixa runners, this one passes the error up, so the caller must handle
            ' it.
            Throw ex
        Finally
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try


    End Function

    ''' <summary>
    ''' Maps the current row. Codigo and Descricao are assigned without a null check. Every other
    ''' column becomes a Decimal, with null giving 0.
    ''' </summary>
    Private Function AtualizaCampos()

        Dim pr As New Model.Clafiscal
        pr.Codigo = MyDR("codigo")
        pr.Descricao = MyDR("descricao")


        If IsDBNull(MyDR("ipi")) Then
            pr.Ipi = 0
        Else
            ' The value is trimmed before conversion. CDec follows the current culture, so " 18 "
            ' gives 18, and "12,5" reads as 12.5 only where the comma is the decimal separator.
            pr.Ipi = CDec(Trim(MyDR("ipi")))

        End If

        If IsDBNull(MyDR("iva")) Then
            pr.Iva = 0
        Else
            pr.Iva = CDec(Trim(MyDR("iva")))

        End If

        If IsDBNull(MyDR("ap")) Then
            pr.AP = 0
        Else
            pr.AP = CDec(Trim(MyDR("ap")))

        End If

        If IsDBNull(MyDR("ba")) Then
            pr.BA = 0
        Else
            pr.BA = CDec(Trim(MyDR("ba")))

        End If
        If IsDBNull(MyDR("ce")) Then
            pr.CE = 0
        Else
            pr.CE = CDec(Trim(MyDR("ce")))

        End If
        If IsDBNull(MyDR("df")) Then
            pr.DF = 0
        Else
            pr.DF = CDec(Trim(MyDR("df")))

        End If
        If IsDBNull(MyDR("es")) Then
            pr.ES = 0
        Else
            pr.ES = CDec(Trim(MyDR("es")))

        End If
        If IsDBNull(MyDR("go")) Then
            pr.GO = 0
        Else
            pr.GO = CDec(Trim(MyDR("go")))

        End If
        If IsDBNull(MyDR("ma")) Then
            pr.MA = 0
        Else
            pr.MA = CDec(Trim(MyDR("ma")))

        End If
        If IsDBNull(MyDR("mg")) Then
            pr.MG = 0
        Else
            pr.MG = CDec(Trim(MyDR("mg")))

        End If
        If IsDBNull(MyDR("ms")) Then
            pr.MS = 0
        Else
            pr.MS = CDec(Trim(MyDR("ms")))

        End If
        If IsDBNull(MyDR("mt")) Then
            pr.MT = 0
        Else
            pr.MT = CDec(Trim(MyDR("mt")))

        End If
        If IsDBNull(MyDR("pa")) Then
            pr.PA = 0
        Else
            pr.PA = CDec(Trim(MyDR("pa")))

        End If
        If IsDBNull(MyDR("pb")) Then
            pr.PB = 0
        Else
            pr.PB = CDec(Trim(MyDR("pb")))

        End If
        If IsDBNull(MyDR("pe")) Then
            pr.PE = 0
        Else
            pr.PE = CDec(Trim(MyDR("pe")))

        End If
        If IsDBNull(MyDR("pi")) Then
            pr.PI = 0
        Else
            pr.PI = CDec(Trim(MyDR("pi")))

        End If
        If IsDBNull(MyDR("pr")) Then
            pr.PR = 0
        Else
            pr.PR = CDec(Trim(MyDR("pr")))

        End If
        If IsDBNull(MyDR("rj")) Then
            pr.RJ = 0
        Else
            pr.RJ = CDec(Trim(MyDR("rj")))

        End If
        If IsDBNull(MyDR("rn")) Then
            pr.RN = 0
        Else
            pr.RN = CDec(Trim(MyDR("rn")))

        End If
        If IsDBNull(MyDR("ro")) Then
            pr.RO = 0
        Else
            pr.RO = CDec(Trim(MyDR("ro")))

        End If
        If IsDBNull(MyDR("rr")) Then
            pr.RR = 0
        Else
            pr.RR = CDec(Trim(MyDR("rr")))

        End If
        If IsDBNull(MyDR("rs")) Then
            pr.RS = 0
        Else
            pr.RS = CDec(Trim(MyDR("rs")))

        End If
        If IsDBNull(MyDR("sc")) Then
            pr.SC = 0
        Else
            pr.SC = CDec(Trim(MyDR("sc")))

        End If

        ' The reader's name lookup falls back to a case-insensitive match, so the upper-case names
        ' here reach the same columns as the lower-case ones above.
        If IsDBNull(MyDR("SE")) Then
            pr.SE = 0
        Else
            pr.SE = CDec(Trim(MyDR("SE")))

        End If
        If IsDBNull(MyDR("sp")) Then
            pr.SP = 0
        Else
            pr.SP = CDec(Trim(MyDR("SP")))

        End If
        If IsDBNull(MyDR("TO")) Then
            pr.TO = 0
        Else
            pr.TO = CDec(Trim(MyDR("TO")))

        End If

        If IsDBNull(MyDR("AC")) Then
            pr.AC = 0
        Else
            ' The null check uses "AC" and the read uses "ac". Both resolve to the same column
            ' through the case-insensitive lookup.
            pr.AC = CDec(Trim(MyDR("ac")))

        End If

        If IsDBNull(MyDR("AL")) Then
            pr.AL = 0
        Else
            pr.AL = CDec(Trim(MyDR("AL")))

        End If
        If IsDBNull(MyDR("AM")) Then
            pr.AM = 0
        Else
            pr.AM = CDec(Trim(MyDR("AM")))

        End If
        Return pr

    End Function

End Class
End Namespace
