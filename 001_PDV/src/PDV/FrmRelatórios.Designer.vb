Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRelatórios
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
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboRelatorio = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtInicial = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtFinal = New System.Windows.Forms.DateTimePicker()
        Me.cmdGerar = New System.Windows.Forms.Button()
        Me.cmdImprimir = New System.Windows.Forms.Button()
        Me.cmdSair = New System.Windows.Forms.Button()
        Me.DataGridViewRelatorio = New System.Windows.Forms.DataGridView()
        CType(Me.DataGridViewRelatorio, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Relatório"
        Me.Label3.AutoSize = True
        '
        'cboRelatorio
        '
        Me.cboRelatorio.Location = New System.Drawing.Point(70, 12)
        Me.cboRelatorio.Name = "cboRelatorio"
        Me.cboRelatorio.Size = New System.Drawing.Size(230, 21)
        Me.cboRelatorio.TabIndex = 1
        Me.cboRelatorio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRelatorio.Items.AddRange(New Object() {"Tabela de preços", "Estoque abaixo do mínimo", "Produtos sem estoque", "Produtos vendidos no período"})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(312, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "De"
        Me.Label1.AutoSize = True
        '
        'dtInicial
        '
        Me.dtInicial.Location = New System.Drawing.Point(340, 12)
        Me.dtInicial.Name = "dtInicial"
        Me.dtInicial.Size = New System.Drawing.Size(110, 20)
        Me.dtInicial.TabIndex = 3
        Me.dtInicial.Format = System.Windows.Forms.DateTimePickerFormat.Short
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(460, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Até"
        Me.Label2.AutoSize = True
        '
        'dtFinal
        '
        Me.dtFinal.Location = New System.Drawing.Point(490, 12)
        Me.dtFinal.Name = "dtFinal"
        Me.dtFinal.Size = New System.Drawing.Size(110, 20)
        Me.dtFinal.TabIndex = 5
        Me.dtFinal.Format = System.Windows.Forms.DateTimePickerFormat.Short
        '
        'cmdGerar
        '
        Me.cmdGerar.Location = New System.Drawing.Point(12, 42)
        Me.cmdGerar.Name = "cmdGerar"
        Me.cmdGerar.Size = New System.Drawing.Size(90, 28)
        Me.cmdGerar.TabIndex = 6
        Me.cmdGerar.Text = "Gerar"
        '
        'cmdImprimir
        '
        Me.cmdImprimir.Location = New System.Drawing.Point(108, 42)
        Me.cmdImprimir.Name = "cmdImprimir"
        Me.cmdImprimir.Size = New System.Drawing.Size(90, 28)
        Me.cmdImprimir.TabIndex = 7
        Me.cmdImprimir.Text = "Imprimir"
        '
        'cmdSair
        '
        Me.cmdSair.Location = New System.Drawing.Point(204, 42)
        Me.cmdSair.Name = "cmdSair"
        Me.cmdSair.Size = New System.Drawing.Size(90, 28)
        Me.cmdSair.TabIndex = 8
        Me.cmdSair.Text = "Sair"
        '
        'DataGridViewRelatorio
        '
        Me.DataGridViewRelatorio.Location = New System.Drawing.Point(12, 78)
        Me.DataGridViewRelatorio.Name = "DataGridViewRelatorio"
        Me.DataGridViewRelatorio.Size = New System.Drawing.Size(596, 350)
        Me.DataGridViewRelatorio.TabIndex = 9
        Me.DataGridViewRelatorio.AllowUserToAddRows = False
        Me.DataGridViewRelatorio.AllowUserToDeleteRows = False
        Me.DataGridViewRelatorio.ReadOnly = True
        Me.DataGridViewRelatorio.RowHeadersVisible = False
        Me.DataGridViewRelatorio.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewRelatorio.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewRelatorio.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'FrmRelatórios
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(620, 440)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboRelatorio)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtInicial)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dtFinal)
        Me.Controls.Add(Me.cmdGerar)
        Me.Controls.Add(Me.cmdImprimir)
        Me.Controls.Add(Me.cmdSair)
        Me.Controls.Add(Me.DataGridViewRelatorio)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.KeyPreview = True
        Me.Name = "FrmRelatórios"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Relatórios de Produtos"
        CType(Me.DataGridViewRelatorio, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboRelatorio As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtInicial As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtFinal As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmdGerar As System.Windows.Forms.Button
    Friend WithEvents cmdImprimir As System.Windows.Forms.Button
    Friend WithEvents cmdSair As System.Windows.Forms.Button
    Friend WithEvents DataGridViewRelatorio As System.Windows.Forms.DataGridView
End Class
End Namespace
