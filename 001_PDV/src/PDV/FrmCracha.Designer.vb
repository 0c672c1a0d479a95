Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCracha
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtCracha = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'txtCracha
        '
        Me.txtCracha.BackColor = System.Drawing.SystemColors.HotTrack
        Me.txtCracha.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCracha.ForeColor = System.Drawing.Color.Yellow
        Me.txtCracha.Location = New System.Drawing.Point(0, 0)
        Me.txtCracha.MaxLength = 10
        Me.txtCracha.Name = "txtCracha"
        Me.txtCracha.Size = New System.Drawing.Size(302, 62)
        Me.txtCracha.TabIndex = 0
        '
        'FrmCracha
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(303, 63)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtCracha)
        Me.MaximizeBox = False
        Me.Name = "FrmCracha"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cracha"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtCracha As TextBox
End Class
End Namespace
