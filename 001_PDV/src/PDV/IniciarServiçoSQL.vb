' Checks the local Windows service MSSQL$SQLEXPRESS and, if it is stopped or stopping, launches
' cmd.exe to run net start on "SQL SERVER (SQLEXPRESS)". Outcomes land in ws_erro as 0, a fixed
' message or exception text. A failing status check in the outer Try shows a message box.
' SurroundingSub issues the same command without checking status first.
Imports System.ServiceProcess
Imports System.Data.SqlClient
Imports System.Net.Mail

Namespace Pdv
Public Class IniciarServiçoSQL
  Sub Main()


    Dim ws_nm_instancia_sql As String
    ws_nm_instancia_sql = "MSSQL$SQLEXPRESS"
    ws_erro = 0

    Dim sqlService As New ServiceController(ws_nm_instancia_sql)


    Try

      ' Reading Status throws when no such service exists. In that case the status check below
      ' throws too and shows the message box.
      sqlService.Status.ToString()

    Catch ex As Exception
      ws_erro = "Serviço SQL não encontrado"
    End Try


    Try
      If sqlService.Status.Equals(ServiceControllerStatus.Stopped) Or
      sqlService.Status.Equals(ServiceControllerStatus.StopPending) Then

        Try

          Dim ws_process As New Process

          Dim params As New ProcessStartInfo("C:\WINDOWS\system32\cmd.exe")
          params.WindowStyle = ProcessWindowStyle.Maximized
          params.Arguments = "/c net start " & """" & "SQL SERVER (SQLEXPRESS)" & """"

          ws_process.StartInfo = params
          ' Start returns without waiting for net start, so the service may still be starting
          ' afterwards.
          ws_process.Start()

          ws_erro = 0
        Catch ex As Exception
          ws_erro = ex.Message
        End Try

      End If

    Catch ex As Exception
      MsgBox("erro de conexão", vbCritical)
    End Try

  End Sub

  Private Sub SurroundingSub()

    Try

      Try

        Dim ws_process As New Process

        Dim params As New ProcessStartInfo("C:\WINDOWS\system32\cmd.exe")
        params.WindowStyle = ProcessWindowStyle.Maximized
        params.Arguments = "/c net start " & """" & "SQL SERVER (SQLEXPRESS)" & """"

        ws_process.StartInfo = params
        ws_process.Start()

      Catch ex As Exception
        ws_erro = ex.Message
      End Try

    Catch ex As Exception
      ws_erro = ex.Message
    End Try

  End Sub


End Class
End Namespace
