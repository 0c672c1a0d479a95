Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Lançamentos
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboTipo = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDescrição = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtValor = New System.Windows.Forms.TextBox()
        Me.cmdGravar = New System.Windows.Forms.Button()
        Me.cmdSair = New System.Windows.Forms.Button()
        Me.DataGridViewLançamentos = New System.Windows.Forms.DataGridView()
        Me.lblSaldo = New System.Windows.Forms.Label()
        CType(Me.DataGridViewLançamentos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Data"
        Me.Label1.AutoSize = True
        '
        'dtData
        '
        Me.dtData.Location = New System.Drawing.Point(90, 12)
        Me.dtData.Name = "dtData"
        Me.dtData.Size = New System.Drawing.Size(110, 20)
        Me.dtData.TabIndex = 1
        Me.dtData.Format = System.Windows.Forms.DateTimePickerFormat.Short
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(220, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Tipo"
        Me.Label2.AutoSize = True
        '
        'cboTipo
        '
        Me.cboTipo.Location = New System.Drawing.Point(260, 12)
        Me.cboTipo.Name = "cboTipo"
        Me.cboTipo.Size = New System.Drawing.Size(120, 21)
        Me.cboTipo.TabIndex = 3
        Me.cboTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTipo.Items.AddRange(New Object() {"Entrada", "Saída"})
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Descrição"
        Me.Label3.AutoSize = True
        '
        'txtDescrição
        '
        Me.txtDescrição.Location = New System.Drawing.Point(90, 42)
        Me.txtDescrição.Name = "txtDescrição"
        Me.txtDescrição.Size = New System.Drawing.Size(290, 20)
        Me.txtDescrição.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Valor R$"
        Me.Label4.AutoSize = True
        '
        'txtValor
        '
        Me.txtValor.Location = New System.Drawing.Point(90, 72)
        Me.txtValor.Name = "txtValor"
        Me.txtValor.Size = New System.Drawing.Size(110, 20)
        Me.txtValor.TabIndex = 7
        Me.txtValor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdGravar
        '
        Me.cmdGravar.Location = New System.Drawing.Point(400, 12)
        Me.cmdGravar.Name = "cmdGravar"
        Me.cmdGravar.Size = New System.Drawing.Size(70, 50)
        Me.cmdGravar.TabIndex = 8
        Me.cmdGravar.Text = "Gravar"
        '
        'cmdSair
        '
        Me.cmdSair.Location = New System.Drawing.Point(476, 12)
        Me.cmdSair.Name = "cmdSair"
        Me.cmdSair.Size = New System.Drawing.Size(70, 50)
        Me.cmdSair.TabIndex = 9
        Me.cmdSair.Text = "Sair"
        '
        'DataGridViewLançamentos
        '
        Me.DataGridViewLançamentos.Location = New System.Drawing.Point(12, 105)
        Me.DataGridViewLançamentos.Name = "DataGridViewLançamentos"
        Me.DataGridViewLançamentos.Size = New System.Drawing.Size(534, 270)
        Me.DataGridViewLançamentos.TabIndex = 10
        Me.DataGridViewLançamentos.AllowUserToAddRows = False
        Me.DataGridViewLançamentos.AllowUserToDeleteRows = False
        Me.DataGridViewLançamentos.ReadOnly = True
        Me.DataGridViewLançamentos.RowHeadersVisible = False
        Me.DataGridViewLançamentos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewLançamentos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewLançamentos.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        '
        'lblSaldo
        '
        Me.lblSaldo.Font = New System.Drawing.Font("Microsoft Sans Serif", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSaldo.Location = New System.Drawing.Point(12, 385)
        Me.lblSaldo.Name = "lblSaldo"
        Me.lblSaldo.Size = New System.Drawing.Size(534, 24)
        Me.lblSaldo.TabIndex = 11
        Me.lblSaldo.Text = ""
        Me.lblSaldo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lançamentos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(560, 420)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtData)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboTipo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDescrição)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtValor)
        Me.Controls.Add(Me.cmdGravar)
        Me.Controls.Add(Me.cmdSair)
        Me.Controls.Add(Me.DataGridViewLançamentos)
        Me.Controls.Add(Me.lblSaldo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.KeyPreview = True
        Me.Name = "Lançamentos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lançamentos de Caixa"
        CType(Me.DataGridViewLançamentos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtData As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboTipo As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDescrição As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtValor As System.Windows.Forms.TextBox
    Friend WithEvents cmdGravar As System.Windows.Forms.Button
    Friend WithEvents cmdSair As System.Windows.Forms.Button
    Friend WithEvents DataGridViewLançamentos As System.Windows.Forms.DataGridView
    Friend WithEvents lblSaldo As System.Windows.Forms.Label
End Class
End Namespace
