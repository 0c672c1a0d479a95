Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEstoque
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
        Me.LabeltxtCodigo = New System.Windows.Forms.Label()
        Me.txtCodigo = New System.Windows.Forms.TextBox()
        Me.lblDescrição = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblEstoque = New System.Windows.Forms.Label()
        Me.LabeltxtQtde = New System.Windows.Forms.Label()
        Me.txtQtde = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboEmpresa = New System.Windows.Forms.ComboBox()
        Me.cmdTransferir = New System.Windows.Forms.Button()
        Me.cmdSair = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabeltxtCodigo
        '
        Me.LabeltxtCodigo.Location = New System.Drawing.Point(12, 15)
        Me.LabeltxtCodigo.Name = "LabeltxtCodigo"
        Me.LabeltxtCodigo.TabIndex = 0
        Me.LabeltxtCodigo.Text = "Produto"
        Me.LabeltxtCodigo.AutoSize = True
        '
        'txtCodigo
        '
        Me.txtCodigo.Location = New System.Drawing.Point(140, 12)
        Me.txtCodigo.Name = "txtCodigo"
        Me.txtCodigo.Size = New System.Drawing.Size(100, 20)
        Me.txtCodigo.TabIndex = 1
        '
        'lblDescrição
        '
        Me.lblDescrição.Location = New System.Drawing.Point(140, 38)
        Me.lblDescrição.Name = "lblDescrição"
        Me.lblDescrição.Size = New System.Drawing.Size(290, 20)
        Me.lblDescrição.TabIndex = 2
        Me.lblDescrição.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Estoque atual"
        Me.Label1.AutoSize = True
        '
        'lblEstoque
        '
        Me.lblEstoque.Location = New System.Drawing.Point(140, 64)
        Me.lblEstoque.Name = "lblEstoque"
        Me.lblEstoque.Size = New System.Drawing.Size(100, 20)
        Me.lblEstoque.TabIndex = 4
        Me.lblEstoque.Text = ""
        '
        'LabeltxtQtde
        '
        Me.LabeltxtQtde.Location = New System.Drawing.Point(12, 93)
        Me.LabeltxtQtde.Name = "LabeltxtQtde"
        Me.LabeltxtQtde.TabIndex = 5
        Me.LabeltxtQtde.Text = "Quantidade"
        Me.LabeltxtQtde.AutoSize = True
        '
        'txtQtde
        '
        Me.txtQtde.Location = New System.Drawing.Point(140, 90)
        Me.txtQtde.Name = "txtQtde"
        Me.txtQtde.Size = New System.Drawing.Size(100, 20)
        Me.txtQtde.TabIndex = 6
        Me.txtQtde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 122)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Para a empresa"
        Me.Label2.AutoSize = True
        '
        'cboEmpresa
        '
        Me.cboEmpresa.Location = New System.Drawing.Point(140, 118)
        Me.cboEmpresa.Name = "cboEmpresa"
        Me.cboEmpresa.Size = New System.Drawing.Size(290, 21)
        Me.cboEmpresa.TabIndex = 8
        Me.cboEmpresa.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cmdTransferir
        '
        Me.cmdTransferir.Location = New System.Drawing.Point(224, 158)
        Me.cmdTransferir.Name = "cmdTransferir"
        Me.cmdTransferir.Size = New System.Drawing.Size(100, 40)
        Me.cmdTransferir.TabIndex = 9
        Me.cmdTransferir.Text = "Transferir"
        '
        'cmdSair
        '
        Me.cmdSair.Location = New System.Drawing.Point(330, 158)
        Me.cmdSair.Name = "cmdSair"
        Me.cmdSair.Size = New System.Drawing.Size(100, 40)
        Me.cmdSair.TabIndex = 10
        Me.cmdSair.Text = "Sair (Esc)"
        '
        'FrmEstoque
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 210)
        Me.Controls.Add(Me.LabeltxtCodigo)
        Me.Controls.Add(Me.txtCodigo)
        Me.Controls.Add(Me.lblDescrição)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblEstoque)
        Me.Controls.Add(Me.LabeltxtQtde)
        Me.Controls.Add(Me.txtQtde)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboEmpresa)
        Me.Controls.Add(Me.cmdTransferir)
        Me.Controls.Add(Me.cmdSair)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.KeyPreview = True
        Me.Name = "FrmEstoque"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Transferência de Estoque"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabeltxtCodigo As System.Windows.Forms.Label
    Friend WithEvents txtCodigo As System.Windows.Forms.TextBox
    Friend WithEvents lblDescrição As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblEstoque As System.Windows.Forms.Label
    Friend WithEvents LabeltxtQtde As System.Windows.Forms.Label
    Friend WithEvents txtQtde As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboEmpresa As System.Windows.Forms.ComboBox
    Friend WithEvents cmdTransferir As System.Windows.Forms.Button
    Friend WithEvents cmdSair As System.Windows.Forms.Button
End Class
End Namespace
