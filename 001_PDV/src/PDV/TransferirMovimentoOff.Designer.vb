Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TransferirMovimentoOff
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtData = New System.Windows.Forms.DateTimePicker()
        Me.cmdTransferir = New System.Windows.Forms.Button()
        Me.cmdSair = New System.Windows.Forms.Button()
        Me.txtResultado = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Movimento do dia"
        Me.Label1.AutoSize = True
        '
        'dtData
        '
        Me.dtData.Location = New System.Drawing.Point(130, 14)
        Me.dtData.Name = "dtData"
        Me.dtData.Size = New System.Drawing.Size(110, 20)
        Me.dtData.TabIndex = 1
        Me.dtData.Format = System.Windows.Forms.DateTimePickerFormat.Short
        '
        'cmdTransferir
        '
        Me.cmdTransferir.Location = New System.Drawing.Point(250, 8)
        Me.cmdTransferir.Name = "cmdTransferir"
        Me.cmdTransferir.Size = New System.Drawing.Size(75, 32)
        Me.cmdTransferir.TabIndex = 2
        Me.cmdTransferir.Text = "Transferir"
        '
        'cmdSair
        '
        Me.cmdSair.Location = New System.Drawing.Point(331, 8)
        Me.cmdSair.Name = "cmdSair"
        Me.cmdSair.Size = New System.Drawing.Size(75, 32)
        Me.cmdSair.TabIndex = 3
        Me.cmdSair.Text = "Sair"
        '
        'txtResultado
        '
        Me.txtResultado.Location = New System.Drawing.Point(12, 50)
        Me.txtResultado.Name = "txtResultado"
        Me.txtResultado.Size = New System.Drawing.Size(394, 138)
        Me.txtResultado.TabIndex = 4
        Me.txtResultado.Multiline = True
        Me.txtResultado.ReadOnly = True
        Me.txtResultado.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'TransferirMovimentoOff
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 200)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtData)
        Me.Controls.Add(Me.cmdTransferir)
        Me.Controls.Add(Me.cmdSair)
        Me.Controls.Add(Me.txtResultado)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.KeyPreview = True
        Me.Name = "TransferirMovimentoOff"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Transferir Movimento Off-Line"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtData As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmdTransferir As System.Windows.Forms.Button
    Friend WithEvents cmdSair As System.Windows.Forms.Button
    Friend WithEvents txtResultado As System.Windows.Forms.TextBox
End Class
End Namespace
