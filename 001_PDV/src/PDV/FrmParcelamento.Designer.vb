Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmParcelamento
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
        Me.ListBoxParcelamento = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'ListBoxParcelamento
        '
        Me.ListBoxParcelamento.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ListBoxParcelamento.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxParcelamento.ForeColor = System.Drawing.Color.Blue
        Me.ListBoxParcelamento.FormattingEnabled = True
        Me.ListBoxParcelamento.ItemHeight = 31
        Me.ListBoxParcelamento.Items.AddRange(New Object() {"1 PARCELA", "2 PARCELAS", "3 PARCELAS", "4 PARCELAS"})
        Me.ListBoxParcelamento.Location = New System.Drawing.Point(0, 0)
        Me.ListBoxParcelamento.Name = "ListBoxParcelamento"
        Me.ListBoxParcelamento.Size = New System.Drawing.Size(281, 252)
        Me.ListBoxParcelamento.TabIndex = 0
        '
        'FrmParcelamento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.ControlBox = False
        Me.Controls.Add(Me.ListBoxParcelamento)
        Me.MaximizeBox = False
        Me.Name = "FrmParcelamento"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Parcelas"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ListBoxParcelamento As ListBox
End Class
End Namespace
