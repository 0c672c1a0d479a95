Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDescrição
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
        Me.TxtDescrição = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'TxtDescrição
        '
        Me.TxtDescrição.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.TxtDescrição.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtDescrição.ForeColor = System.Drawing.SystemColors.Window
        Me.TxtDescrição.Location = New System.Drawing.Point(0, 0)
        Me.TxtDescrição.MaxLength = 65
        Me.TxtDescrição.Name = "TxtDescrição"
        Me.TxtDescrição.Size = New System.Drawing.Size(749, 62)
        Me.TxtDescrição.TabIndex = 0
        '
        'FrmDescrição
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(752, 64)
        Me.ControlBox = False
        Me.Controls.Add(Me.TxtDescrição)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "FrmDescrição"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Descrição do Produto :"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TxtDescrição As TextBox
End Class
End Namespace
