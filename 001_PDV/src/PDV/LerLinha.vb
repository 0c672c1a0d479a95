Imports System.IO
Namespace Pdv
''' <summary>
''' Reads the reply file of the fiscal-document monitor: ws_ok tells whether its first line starts
''' with "OK", and Xmotivo holds the whole reply.
''' </summary>
Public Class LerLinha
    Public Shared Sub LerLinhalog(ByVal nomearquivo As String)
        Xmotivo = ""
        ws_ok = False
        If Not File.Exists(nomearquivo) Then Exit Sub
        Dim Linhas() As String = File.ReadAllLines(nomearquivo)
        Xmotivo = Trim(String.Join(" ", Linhas))
        For Each Linha As String In Linhas
            If Trim(Linha) <> "" Then
                ws_ok = Trim(Linha).ToUpper.StartsWith("OK")
                Exit For
            End If
        Next
    End Sub
End Class
End Namespace
