Imports System.Net.Sockets
Namespace Pdv
''' <summary>
''' Tells whether the machine can reach the network before documents are sent. The host and port
''' come from estoque.ini, [Conexao] Host and Porta; with no host set, a network interface that is
''' up is enough.
''' </summary>
Public Class VerificaConexao
    Public Shared Function VerificaConexao_TcpSocket() As Boolean
        Dim Host As String = Trim(Fu_le_Meuini("Conexao", "Host", 100))
        Dim Porta As Integer = Val(Fu_le_Meuini("Conexao", "Porta", 10))
        If Host = "" Then Return System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable()
        If Porta = 0 Then Porta = 80
        Try
            Using Cliente As New TcpClient
                Return Cliente.ConnectAsync(Host, Porta).Wait(3000) AndAlso Cliente.Connected
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
End Namespace
