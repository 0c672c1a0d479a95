Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAberturaDeCaixa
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAberturaDeCaixa))
        Me.txtSaldoinicial = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'txtSaldoinicial
        '
        Me.txtSaldoinicial.BackColor = System.Drawing.SystemColors.HotTrack
        Me.txtSaldoinicial.Font = New System.Drawing.Font("Microsoft Sans Serif", 48.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSaldoinicial.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtSaldoinicial.Location = New System.Drawing.Point(0, 0)
        Me.txtSaldoinicial.Multiline = True
        Me.txtSaldoinicial.Name = "txtSaldoinicial"
        Me.txtSaldoinicial.Size = New System.Drawing.Size(332, 74)
        Me.txtSaldoinicial.TabIndex = 0
        Me.txtSaldoinicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FrmAberturaDeCaixa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(332, 75)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtSaldoinicial)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FrmAberturaDeCaixa"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Abertura De Caixa"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtSaldoinicial As System.Windows.Forms.TextBox
End Class
End Namespace
