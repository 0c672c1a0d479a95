Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Produtos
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
        Me.LabelTxtCódigo = New System.Windows.Forms.Label()
        Me.TxtCódigo = New System.Windows.Forms.TextBox()
        Me.LabeltxtDescrição = New System.Windows.Forms.Label()
        Me.txtDescrição = New System.Windows.Forms.TextBox()
        Me.LabeltxtReferência = New System.Windows.Forms.Label()
        Me.txtReferência = New System.Windows.Forms.TextBox()
        Me.LabeltxtCodBarras = New System.Windows.Forms.Label()
        Me.txtCodBarras = New System.Windows.Forms.TextBox()
        Me.LabeltxtPreço = New System.Windows.Forms.Label()
        Me.txtPreço = New System.Windows.Forms.TextBox()
        Me.LabeltxtEstoque = New System.Windows.Forms.Label()
        Me.txtEstoque = New System.Windows.Forms.TextBox()
        Me.chkAtivo = New System.Windows.Forms.CheckBox()
        Me.cmdGravar = New System.Windows.Forms.Button()
        Me.cmdSair = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelTxtCódigo
        '
        Me.LabelTxtCódigo.Location = New System.Drawing.Point(12, 15)
        Me.LabelTxtCódigo.Name = "LabelTxtCódigo"
        Me.LabelTxtCódigo.TabIndex = 0
        Me.LabelTxtCódigo.Text = "Código"
        Me.LabelTxtCódigo.AutoSize = True
        '
        'TxtCódigo
        '
        Me.TxtCódigo.Location = New System.Drawing.Point(140, 12)
        Me.TxtCódigo.Name = "TxtCódigo"
        Me.TxtCódigo.Size = New System.Drawing.Size(100, 20)
        Me.TxtCódigo.TabIndex = 1
        '
        'LabeltxtDescrição
        '
        Me.LabeltxtDescrição.Location = New System.Drawing.Point(12, 43)
        Me.LabeltxtDescrição.Name = "LabeltxtDescrição"
        Me.LabeltxtDescrição.TabIndex = 2
        Me.LabeltxtDescrição.Text = "Descrição"
        Me.LabeltxtDescrição.AutoSize = True
        '
        'txtDescrição
        '
        Me.txtDescrição.Location = New System.Drawing.Point(140, 40)
        Me.txtDescrição.Name = "txtDescrição"
        Me.txtDescrição.Size = New System.Drawing.Size(300, 20)
        Me.txtDescrição.TabIndex = 3
        '
        'LabeltxtReferência
        '
        Me.LabeltxtReferência.Location = New System.Drawing.Point(12, 71)
        Me.LabeltxtReferência.Name = "LabeltxtReferência"
        Me.LabeltxtReferência.TabIndex = 4
        Me.LabeltxtReferência.Text = "Referência"
        Me.LabeltxtReferência.AutoSize = True
        '
        'txtReferência
        '
        Me.txtReferência.Location = New System.Drawing.Point(140, 68)
        Me.txtReferência.Name = "txtReferência"
        Me.txtReferência.Size = New System.Drawing.Size(160, 20)
        Me.txtReferência.TabIndex = 5
        '
        'LabeltxtCodBarras
        '
        Me.LabeltxtCodBarras.Location = New System.Drawing.Point(12, 99)
        Me.LabeltxtCodBarras.Name = "LabeltxtCodBarras"
        Me.LabeltxtCodBarras.TabIndex = 6
        Me.LabeltxtCodBarras.Text = "Código de Barras"
        Me.LabeltxtCodBarras.AutoSize = True
        '
        'txtCodBarras
        '
        Me.txtCodBarras.Location = New System.Drawing.Point(140, 96)
        Me.txtCodBarras.Name = "txtCodBarras"
        Me.txtCodBarras.Size = New System.Drawing.Size(160, 20)
        Me.txtCodBarras.TabIndex = 7
        '
        'LabeltxtPreço
        '
        Me.LabeltxtPreço.Location = New System.Drawing.Point(12, 127)
        Me.LabeltxtPreço.Name = "LabeltxtPreço"
        Me.LabeltxtPreço.TabIndex = 8
        Me.LabeltxtPreço.Text = "Preço R$"
        Me.LabeltxtPreço.AutoSize = True
        '
        'txtPreço
        '
        Me.txtPreço.Location = New System.Drawing.Point(140, 124)
        Me.txtPreço.Name = "txtPreço"
        Me.txtPreço.Size = New System.Drawing.Size(100, 20)
        Me.txtPreço.TabIndex = 9
        Me.txtPreço.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LabeltxtEstoque
        '
        Me.LabeltxtEstoque.Location = New System.Drawing.Point(12, 155)
        Me.LabeltxtEstoque.Name = "LabeltxtEstoque"
        Me.LabeltxtEstoque.TabIndex = 10
        Me.LabeltxtEstoque.Text = "Estoque"
        Me.LabeltxtEstoque.AutoSize = True
        '
        'txtEstoque
        '
        Me.txtEstoque.Location = New System.Drawing.Point(140, 152)
        Me.txtEstoque.Name = "txtEstoque"
        Me.txtEstoque.Size = New System.Drawing.Size(100, 20)
        Me.txtEstoque.TabIndex = 11
        Me.txtEstoque.ReadOnly = True
        Me.txtEstoque.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkAtivo
        '
        Me.chkAtivo.Location = New System.Drawing.Point(140, 180)
        Me.chkAtivo.Name = "chkAtivo"
        Me.chkAtivo.Size = New System.Drawing.Size(100, 20)
        Me.chkAtivo.TabIndex = 12
        Me.chkAtivo.Text = "Ativo"
        '
        'cmdGravar
        '
        Me.cmdGravar.Location = New System.Drawing.Point(234, 210)
        Me.cmdGravar.Name = "cmdGravar"
        Me.cmdGravar.Size = New System.Drawing.Size(100, 40)
        Me.cmdGravar.TabIndex = 13
        Me.cmdGravar.Text = "Gravar (F5)"
        '
        'cmdSair
        '
        Me.cmdSair.Location = New System.Drawing.Point(340, 210)
        Me.cmdSair.Name = "cmdSair"
        Me.cmdSair.Size = New System.Drawing.Size(100, 40)
        Me.cmdSair.TabIndex = 14
        Me.cmdSair.Text = "Sair (Esc)"
        '
        'Produtos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(460, 260)
        Me.Controls.Add(Me.LabelTxtCódigo)
        Me.Controls.Add(Me.TxtCódigo)
        Me.Controls.Add(Me.LabeltxtDescrição)
        Me.Controls.Add(Me.txtDescrição)
        Me.Controls.Add(Me.LabeltxtReferência)
        Me.Controls.Add(Me.txtReferência)
        Me.Controls.Add(Me.LabeltxtCodBarras)
        Me.Controls.Add(Me.txtCodBarras)
        Me.Controls.Add(Me.LabeltxtPreço)
        Me.Controls.Add(Me.txtPreço)
        Me.Controls.Add(Me.LabeltxtEstoque)
        Me.Controls.Add(Me.txtEstoque)
        Me.Controls.Add(Me.chkAtivo)
        Me.Controls.Add(Me.cmdGravar)
        Me.Controls.Add(Me.cmdSair)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.KeyPreview = True
        Me.Name = "Produtos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cadastro de Produtos"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelTxtCódigo As System.Windows.Forms.Label
    Friend WithEvents TxtCódigo As System.Windows.Forms.TextBox
    Friend WithEvents LabeltxtDescrição As System.Windows.Forms.Label
    Friend WithEvents txtDescrição As System.Windows.Forms.TextBox
    Friend WithEvents LabeltxtReferência As System.Windows.Forms.Label
    Friend WithEvents txtReferência As System.Windows.Forms.TextBox
    Friend WithEvents LabeltxtCodBarras As System.Windows.Forms.Label
    Friend WithEvents txtCodBarras As System.Windows.Forms.TextBox
    Friend WithEvents LabeltxtPreço As System.Windows.Forms.Label
    Friend WithEvents txtPreço As System.Windows.Forms.TextBox
    Friend WithEvents LabeltxtEstoque As System.Windows.Forms.Label
    Friend WithEvents txtEstoque As System.Windows.Forms.TextBox
    Friend WithEvents chkAtivo As System.Windows.Forms.CheckBox
    Friend WithEvents cmdGravar As System.Windows.Forms.Button
    Friend WithEvents cmdSair As System.Windows.Forms.Button
End Class
End Namespace
