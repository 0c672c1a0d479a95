Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmObsItem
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
        Me.txtObsItem = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'txtObsItem
        '
        Me.txtObsItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtObsItem.Location = New System.Drawing.Point(0, 0)
        Me.txtObsItem.MaxLength = 60
        Me.txtObsItem.Multiline = True
        Me.txtObsItem.Name = "txtObsItem"
        Me.txtObsItem.Size = New System.Drawing.Size(461, 80)
        Me.txtObsItem.TabIndex = 0
        '
        'FrmObsItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(454, 81)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtObsItem)
        Me.MaximizeBox = False
        Me.Name = "FrmObsItem"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Observações do item"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtObsItem As TextBox
End Class
End Namespace
