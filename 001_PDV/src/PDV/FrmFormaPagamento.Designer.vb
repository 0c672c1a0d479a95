Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFormaPagamento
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
        Me.ListBoxFormaPagamento = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'ListBoxFormaPagamento
        '
        Me.ListBoxFormaPagamento.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ListBoxFormaPagamento.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxFormaPagamento.ForeColor = System.Drawing.SystemColors.MenuHighlight
        Me.ListBoxFormaPagamento.FormattingEnabled = True
        Me.ListBoxFormaPagamento.ItemHeight = 31
        Me.ListBoxFormaPagamento.Location = New System.Drawing.Point(0, 0)
        Me.ListBoxFormaPagamento.Name = "ListBoxFormaPagamento"
        Me.ListBoxFormaPagamento.Size = New System.Drawing.Size(300, 252)
        Me.ListBoxFormaPagamento.TabIndex = 0
        '
        'FrmFormaPagamento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(297, 267)
        Me.ControlBox = False
        Me.Controls.Add(Me.ListBoxFormaPagamento)
        Me.MaximizeBox = False
        Me.Name = "FrmFormaPagamento"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Forma de Pagamento"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ListBoxFormaPagamento As ListBox
End Class
End Namespace
