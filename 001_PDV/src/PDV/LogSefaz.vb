' Writes a message as the entire content of the named text file, replacing whatever it held
' before; if the file cannot be created or written, an error note with the current time is sent
' through MeuLog.log to Sefaz.dat in the application folder.
Imports System
Imports System.IO

Namespace Pdv
Public Class LogSefaz
    Private Const Defaultlogfile As String = ""

    Public Shared Sub log(ByVal msg As String, ByVal nomearquivo As String)
        Dim logFile As StreamWriter
        Try
            logFile = File.CreateText(nomearquivo)
            logFile.WriteLine(msg)
            logFile.Flush()
            logFile.Close()
        Catch ex As Exception

            Call MeuLog.log(Now & " - " & "Erro Abrindo Arquivo Texto Sefaz. ", App_Path() & "Sefaz.dat")

        End Try

    End Sub
End Class
End Namespace
