' Appends one line to a text log file. It creates the file when its folder exists, and otherwise
' writes to Pedidositelog.dat under CaixaModulo.App_Path(). Each call opens, writes, flushes and
' closes the file.
Namespace Pdv
Public Class MeuLogObs2

    Public Shared Sub log(ByVal msg As String, ByVal nomearquivo As String)
        Try
            Dim sw As IO.StreamWriter

            If IO.File.Exists(nomearquivo) Then
                sw = IO.File.AppendText(nomearquivo)

            ElseIf IO.Directory.Exists(IO.Path.GetDirectoryName(nomearquivo)) Then
                sw = IO.File.CreateText(nomearquivo)
            Else

                ' The fallback name is joined straight onto App_Path() with no separator added, so
                ' the final path depends on how App_Path() ends.
                sw = IO.File.AppendText(CaixaModulo.App_Path() & "Pedidositelog.dat")
            End If

            sw.WriteLine(msg)
            sw.Flush()
            sw.Close()
        Catch e As Exception
            ' On any failure the original msg is not written; only a timestamped notice goes to
            ' the fallback file through MeuLog.log.
            MeuLog.log(Now & " - Erro Abrindo Arquivo Log. ", CaixaModulo.App_Path() & "Pedidositelog.dat")

        End Try
    End Sub
End Class
End Namespace
