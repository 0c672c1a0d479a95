Namespace My

    ' Início do programa: FrmAbertura escolhe o terminal e abre FrmPrincipal. Com os códigos da
    ' empresa e do usuário na linha de comando (lidos por Caixa_Load), o programa abre o Caixa.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = False
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            If System.Environment.GetCommandLineArgs().Length > 2 Then
                Me.MainForm = Global.Pdv.Caixa
            Else
                Me.MainForm = Global.Pdv.FrmAbertura
            End If
        End Sub
    End Class

End Namespace
