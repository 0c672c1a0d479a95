Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmComanda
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

    'OBSERVAÇÃO: O procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TxtComanda = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'TxtComanda
        '
        Me.TxtComanda.BackColor = System.Drawing.SystemColors.HotTrack
        Me.TxtComanda.Font = New System.Drawing.Font("Microsoft Sans Serif", 48.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtComanda.ForeColor = System.Drawing.Color.Yellow
        Me.TxtComanda.Location = New System.Drawing.Point(0, 0)
        Me.TxtComanda.Name = "TxtComanda"
        Me.TxtComanda.Size = New System.Drawing.Size(386, 80)
        Me.TxtComanda.TabIndex = 0
        '
        'FrmComanda
        '
        Me.ClientSize = New System.Drawing.Size(385, 80)
        Me.ControlBox = False
        Me.Controls.Add(Me.TxtComanda)
        Me.MaximizeBox = False
        Me.Name = "FrmComanda"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtvalor As TextBox
    Friend WithEvents TxtComanda As TextBox
End Class
End Namespace
