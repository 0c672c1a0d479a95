Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDocumentos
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
        Me.ListBoxDocumentos = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'ListBoxDocumentos
        '
        Me.ListBoxDocumentos.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ListBoxDocumentos.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxDocumentos.ForeColor = System.Drawing.Color.Blue
        Me.ListBoxDocumentos.FormattingEnabled = True
        Me.ListBoxDocumentos.ItemHeight = 31
        Me.ListBoxDocumentos.Location = New System.Drawing.Point(0, 0)
        Me.ListBoxDocumentos.Name = "ListBoxDocumentos"
        Me.ListBoxDocumentos.Size = New System.Drawing.Size(335, 252)
        Me.ListBoxDocumentos.TabIndex = 0
        '
        'FrmDocumentos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(335, 261)
        Me.ControlBox = False
        Me.Controls.Add(Me.ListBoxDocumentos)
        Me.MaximizeBox = False
        Me.Name = "FrmDocumentos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Selecione Equipamento"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ListBoxDocumentos As System.Windows.Forms.ListBox


End Class
End Namespace
