Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRelatorioSAT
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
        Me.dtInicial = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtFinal = New System.Windows.Forms.DateTimePicker()
        Me.cmdGerar = New System.Windows.Forms.Button()
        Me.cmdImprimir = New System.Windows.Forms.Button()
        Me.cmdSair = New System.Windows.Forms.Button()
        Me.DataGridViewResumo = New System.Windows.Forms.DataGridView()
        Me.DataGridViewCupons = New System.Windows.Forms.DataGridView()
        CType(Me.DataGridViewResumo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewCupons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "De"
        Me.Label1.AutoSize = True
        '
        'dtInicial
        '
        Me.dtInicial.Location = New System.Drawing.Point(40, 12)
        Me.dtInicial.Name = "dtInicial"
        Me.dtInicial.Size = New System.Drawing.Size(110, 20)
        Me.dtInicial.TabIndex = 1
        Me.dtInicial.Format = System.Windows.Forms.DateTimePickerFormat.Short
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(160, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Até"
        Me.Label2.AutoSize = True
        '
        'dtFinal
        '
        Me.dtFinal.Location = New System.Drawing.Point(190, 12)
        Me.dtFinal.Name = "dtFinal"
        Me.dtFinal.Size = New System.Drawing.Size(110, 20)
        Me.dtFinal.TabIndex = 3
        Me.dtFinal.Format = System.Windows.Forms.DateTimePickerFormat.Short
        '
        'cmdGerar
        '
        Me.cmdGerar.Location = New System.Drawing.Point(310, 8)
        Me.cmdGerar.Name = "cmdGerar"
        Me.cmdGerar.Size = New System.Drawing.Size(90, 28)
        Me.cmdGerar.TabIndex = 4
        Me.cmdGerar.Text = "Gerar"
        '
        'cmdImprimir
        '
        Me.cmdImprimir.Location = New System.Drawing.Point(406, 8)
        Me.cmdImprimir.Name = "cmdImprimir"
        Me.cmdImprimir.Size = New System.Drawing.Size(90, 28)
        Me.cmdImprimir.TabIndex = 5
        Me.cmdImprimir.Text = "Imprimir"
        '
        'cmdSair
        '
        Me.cmdSair.Location = New System.Drawing.Point(502, 8)
        Me.cmdSair.Name = "cmdSair"
        Me.cmdSair.Size = New System.Drawing.Size(90, 28)
        Me.cmdSair.TabIndex = 6
        Me.cmdSair.Text = "Sair"
        '
        'DataGridViewResumo
        '
        Me.DataGridViewResumo.Location = New System.Drawing.Point(12, 44)
        Me.DataGridViewResumo.Name = "DataGridViewResumo"
        Me.DataGridViewResumo.Size = New System.Drawing.Size(596, 100)
        Me.DataGridViewResumo.TabIndex = 7
        Me.DataGridViewResumo.AllowUserToAddRows = False
        Me.DataGridViewResumo.AllowUserToDeleteRows = False
        Me.DataGridViewResumo.ReadOnly = True
        Me.DataGridViewResumo.RowHeadersVisible = False
        Me.DataGridViewResumo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewResumo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewResumo.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'DataGridViewCupons
        '
        Me.DataGridViewCupons.Location = New System.Drawing.Point(12, 150)
        Me.DataGridViewCupons.Name = "DataGridViewCupons"
        Me.DataGridViewCupons.Size = New System.Drawing.Size(596, 280)
        Me.DataGridViewCupons.TabIndex = 8
        Me.DataGridViewCupons.AllowUserToAddRows = False
        Me.DataGridViewCupons.AllowUserToDeleteRows = False
        Me.DataGridViewCupons.ReadOnly = True
        Me.DataGridViewCupons.RowHeadersVisible = False
        Me.DataGridViewCupons.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewCupons.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewCupons.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'frmRelatorioSAT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(620, 440)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtInicial)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dtFinal)
        Me.Controls.Add(Me.cmdGerar)
        Me.Controls.Add(Me.cmdImprimir)
        Me.Controls.Add(Me.cmdSair)
        Me.Controls.Add(Me.DataGridViewResumo)
        Me.Controls.Add(Me.DataGridViewCupons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.KeyPreview = True
        Me.Name = "frmRelatorioSAT"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Relatórios S@T-CFe"
        CType(Me.DataGridViewResumo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewCupons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtInicial As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtFinal As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmdGerar As System.Windows.Forms.Button
    Friend WithEvents cmdImprimir As System.Windows.Forms.Button
    Friend WithEvents cmdSair As System.Windows.Forms.Button
    Friend WithEvents DataGridViewResumo As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewCupons As System.Windows.Forms.DataGridView
End Class
End Namespace
