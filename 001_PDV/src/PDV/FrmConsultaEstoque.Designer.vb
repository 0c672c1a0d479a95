Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmConsultaEstoque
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
        Me.lblProduto = New System.Windows.Forms.Label()
        Me.DataGridViewEstoque = New System.Windows.Forms.DataGridView()
        Me.cmdSair = New System.Windows.Forms.Button()
        CType(Me.DataGridViewEstoque, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblProduto
        '
        Me.lblProduto.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProduto.Location = New System.Drawing.Point(12, 10)
        Me.lblProduto.Name = "lblProduto"
        Me.lblProduto.Size = New System.Drawing.Size(396, 22)
        Me.lblProduto.TabIndex = 0
        Me.lblProduto.Text = ""
        '
        'DataGridViewEstoque
        '
        Me.DataGridViewEstoque.Location = New System.Drawing.Point(12, 38)
        Me.DataGridViewEstoque.Name = "DataGridViewEstoque"
        Me.DataGridViewEstoque.Size = New System.Drawing.Size(396, 170)
        Me.DataGridViewEstoque.TabIndex = 1
        Me.DataGridViewEstoque.AllowUserToAddRows = False
        Me.DataGridViewEstoque.AllowUserToDeleteRows = False
        Me.DataGridViewEstoque.ReadOnly = True
        Me.DataGridViewEstoque.RowHeadersVisible = False
        Me.DataGridViewEstoque.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewEstoque.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewEstoque.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'cmdSair
        '
        Me.cmdSair.Location = New System.Drawing.Point(308, 214)
        Me.cmdSair.Name = "cmdSair"
        Me.cmdSair.Size = New System.Drawing.Size(100, 36)
        Me.cmdSair.TabIndex = 2
        Me.cmdSair.Text = "Sair (Esc)"
        '
        'FrmConsultaEstoque
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 260)
        Me.Controls.Add(Me.lblProduto)
        Me.Controls.Add(Me.DataGridViewEstoque)
        Me.Controls.Add(Me.cmdSair)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.KeyPreview = True
        Me.Name = "FrmConsultaEstoque"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Estoque nas Lojas"
        CType(Me.DataGridViewEstoque, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblProduto As System.Windows.Forms.Label
    Friend WithEvents DataGridViewEstoque As System.Windows.Forms.DataGridView
    Friend WithEvents cmdSair As System.Windows.Forms.Button
End Class
End Namespace
