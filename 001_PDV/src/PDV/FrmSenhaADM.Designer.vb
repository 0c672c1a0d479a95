Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSenhaADM
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TxtSenha = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'TxtSenha
        '
        Me.TxtSenha.BackColor = System.Drawing.SystemColors.HotTrack
        Me.TxtSenha.Font = New System.Drawing.Font("Microsoft Sans Serif", 48.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSenha.ForeColor = System.Drawing.Color.Yellow
        Me.TxtSenha.Location = New System.Drawing.Point(0, 0)
        Me.TxtSenha.Name = "TxtSenha"
        Me.TxtSenha.Size = New System.Drawing.Size(381, 80)
        Me.TxtSenha.TabIndex = 0
        Me.TxtSenha.UseSystemPasswordChar = True
        '
        'FrmSenhaADM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 80)
        Me.ControlBox = false
        Me.Controls.Add(Me.TxtSenha)
        Me.MaximizeBox = false
        Me.Name = "FrmSenhaADM"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Informar a senha de autorização(Administrador)"
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub

    Friend WithEvents TxtSenha As System.Windows.Forms.TextBox
End Class
End Namespace
