Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmVendedor
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ListBoxVendedor = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'ListBoxVendedor
        '
        Me.ListBoxVendedor.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ListBoxVendedor.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxVendedor.ForeColor = System.Drawing.Color.Blue
        Me.ListBoxVendedor.FormattingEnabled = True
        Me.ListBoxVendedor.ItemHeight = 31
        Me.ListBoxVendedor.Location = New System.Drawing.Point(0, 0)
        Me.ListBoxVendedor.Name = "ListBoxVendedor"
        Me.ListBoxVendedor.Size = New System.Drawing.Size(362, 252)
        Me.ListBoxVendedor.TabIndex = 0
        '
        'FrmVendedor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(362, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.ListBoxVendedor)
        Me.MaximizeBox = False
        Me.Name = "FrmVendedor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Selecionar Vendedor(a)"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ListBoxVendedor As ListBox
End Class
End Namespace
