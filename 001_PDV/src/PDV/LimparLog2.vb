' Deletes a log file at the given path if it exists and silently ignores any failure; log and
' logEvento do exactly the same thing.
Imports System
Namespace Pdv
Public Class LimparLog2

    Public Shared Sub log(ByVal NomeArquivo As String)
        Try

            ' File.Exists returns false for a null, empty or invalid path, so nothing is deleted
            ' then and no exception is raised.
            If System.IO.File.Exists(NomeArquivo) Then
                System.IO.File.Delete(NomeArquivo)
            End If
        Catch e As Exception
        End Try

    End Sub


    Public Shared Sub logEvento(ByVal NomeArquivo As String)
        Try

            If System.IO.File.Exists(NomeArquivo) Then
                System.IO.File.Delete(NomeArquivo)
            End If
        Catch e As Exception
        End Try
    End Sub

End Class
End Namespace
