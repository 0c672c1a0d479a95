Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TelaRecebimento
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
        Me.txtValorTotalFixo = New System.Windows.Forms.TextBox()
        Me.DataGridViewTelaRecebimento = New System.Windows.Forms.DataGridView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelTituloRecebido = New System.Windows.Forms.Label()
        Me.txtRecebido = New System.Windows.Forms.TextBox()
        Me.cmdConfirmarPagamento = New System.Windows.Forms.Button()
        Me.cmdSair = New System.Windows.Forms.Button()
        CType(Me.DataGridViewTelaRecebimento, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Total dos Pedidos"
        Me.Label1.AutoSize = True
        '
        'txtValorTotalFixo
        '
        Me.txtValorTotalFixo.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorTotalFixo.Location = New System.Drawing.Point(300, 12)
        Me.txtValorTotalFixo.Name = "txtValorTotalFixo"
        Me.txtValorTotalFixo.Size = New System.Drawing.Size(205, 38)
        Me.txtValorTotalFixo.TabIndex = 1
        Me.txtValorTotalFixo.ReadOnly = True
        Me.txtValorTotalFixo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataGridViewTelaRecebimento
        '
        Me.DataGridViewTelaRecebimento.Location = New System.Drawing.Point(12, 60)
        Me.DataGridViewTelaRecebimento.Name = "DataGridViewTelaRecebimento"
        Me.DataGridViewTelaRecebimento.Size = New System.Drawing.Size(493, 220)
        Me.DataGridViewTelaRecebimento.TabIndex = 2
        Me.DataGridViewTelaRecebimento.AllowUserToAddRows = False
        Me.DataGridViewTelaRecebimento.AllowUserToDeleteRows = False
        Me.DataGridViewTelaRecebimento.ReadOnly = True
        Me.DataGridViewTelaRecebimento.MultiSelect = False
        Me.DataGridViewTelaRecebimento.RowHeadersVisible = False
        Me.DataGridViewTelaRecebimento.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewTelaRecebimento.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewTelaRecebimento.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 285)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Duplo clique (ou Enter) na forma de pagamento para informar o valor."
        Me.Label2.AutoSize = True
        '
        'LabelTituloRecebido
        '
        Me.LabelTituloRecebido.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTituloRecebido.Location = New System.Drawing.Point(12, 313)
        Me.LabelTituloRecebido.Name = "LabelTituloRecebido"
        Me.LabelTituloRecebido.TabIndex = 4
        Me.LabelTituloRecebido.Text = "Recebido"
        Me.LabelTituloRecebido.AutoSize = True
        '
        'txtRecebido
        '
        Me.txtRecebido.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRecebido.Location = New System.Drawing.Point(300, 308)
        Me.txtRecebido.Name = "txtRecebido"
        Me.txtRecebido.Size = New System.Drawing.Size(205, 38)
        Me.txtRecebido.TabIndex = 5
        Me.txtRecebido.ReadOnly = True
        Me.txtRecebido.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdConfirmarPagamento
        '
        Me.cmdConfirmarPagamento.Location = New System.Drawing.Point(300, 360)
        Me.cmdConfirmarPagamento.Name = "cmdConfirmarPagamento"
        Me.cmdConfirmarPagamento.Size = New System.Drawing.Size(100, 45)
        Me.cmdConfirmarPagamento.TabIndex = 6
        Me.cmdConfirmarPagamento.Text = "Confirmar (F5)"
        Me.cmdConfirmarPagamento.Enabled = False
        '
        'cmdSair
        '
        Me.cmdSair.Location = New System.Drawing.Point(405, 360)
        Me.cmdSair.Name = "cmdSair"
        Me.cmdSair.Size = New System.Drawing.Size(100, 45)
        Me.cmdSair.TabIndex = 7
        Me.cmdSair.Text = "Sair (Esc)"
        '
        'TelaRecebimento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(520, 420)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtValorTotalFixo)
        Me.Controls.Add(Me.DataGridViewTelaRecebimento)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelTituloRecebido)
        Me.Controls.Add(Me.txtRecebido)
        Me.Controls.Add(Me.cmdConfirmarPagamento)
        Me.Controls.Add(Me.cmdSair)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.KeyPreview = True
        Me.Name = "TelaRecebimento"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Recebimento de Pedidos"
        CType(Me.DataGridViewTelaRecebimento, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtValorTotalFixo As System.Windows.Forms.TextBox
    Friend WithEvents DataGridViewTelaRecebimento As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelTituloRecebido As System.Windows.Forms.Label
    Friend WithEvents txtRecebido As System.Windows.Forms.TextBox
    Friend WithEvents cmdConfirmarPagamento As System.Windows.Forms.Button
    Friend WithEvents cmdSair As System.Windows.Forms.Button
End Class
End Namespace
