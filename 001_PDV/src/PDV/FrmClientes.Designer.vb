Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmClientes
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
        Me.LabeltxtCodigoCliente = New System.Windows.Forms.Label()
        Me.txtCodigoCliente = New System.Windows.Forms.TextBox()
        Me.LabeltxtRazaoSocial = New System.Windows.Forms.Label()
        Me.txtRazaoSocial = New System.Windows.Forms.TextBox()
        Me.LabeltxtSobrenome = New System.Windows.Forms.Label()
        Me.txtSobrenome = New System.Windows.Forms.TextBox()
        Me.LabeltxtCgcCpf = New System.Windows.Forms.Label()
        Me.txtCgcCpf = New System.Windows.Forms.TextBox()
        Me.LabeltxtRgInscr = New System.Windows.Forms.Label()
        Me.txtRgInscr = New System.Windows.Forms.TextBox()
        Me.LabeltxtEmail = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.LabeltxtLimiteCredito = New System.Windows.Forms.Label()
        Me.txtLimiteCredito = New System.Windows.Forms.TextBox()
        Me.cmdGravar = New System.Windows.Forms.Button()
        Me.cmdSair = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabeltxtCodigoCliente
        '
        Me.LabeltxtCodigoCliente.Location = New System.Drawing.Point(12, 15)
        Me.LabeltxtCodigoCliente.Name = "LabeltxtCodigoCliente"
        Me.LabeltxtCodigoCliente.TabIndex = 0
        Me.LabeltxtCodigoCliente.Text = "Código"
        Me.LabeltxtCodigoCliente.AutoSize = True
        '
        'txtCodigoCliente
        '
        Me.txtCodigoCliente.Location = New System.Drawing.Point(140, 12)
        Me.txtCodigoCliente.Name = "txtCodigoCliente"
        Me.txtCodigoCliente.Size = New System.Drawing.Size(100, 20)
        Me.txtCodigoCliente.TabIndex = 1
        '
        'LabeltxtRazaoSocial
        '
        Me.LabeltxtRazaoSocial.Location = New System.Drawing.Point(12, 43)
        Me.LabeltxtRazaoSocial.Name = "LabeltxtRazaoSocial"
        Me.LabeltxtRazaoSocial.TabIndex = 2
        Me.LabeltxtRazaoSocial.Text = "Nome / Razão Social"
        Me.LabeltxtRazaoSocial.AutoSize = True
        '
        'txtRazaoSocial
        '
        Me.txtRazaoSocial.Location = New System.Drawing.Point(140, 40)
        Me.txtRazaoSocial.Name = "txtRazaoSocial"
        Me.txtRazaoSocial.Size = New System.Drawing.Size(300, 20)
        Me.txtRazaoSocial.TabIndex = 3
        '
        'LabeltxtSobrenome
        '
        Me.LabeltxtSobrenome.Location = New System.Drawing.Point(12, 71)
        Me.LabeltxtSobrenome.Name = "LabeltxtSobrenome"
        Me.LabeltxtSobrenome.TabIndex = 4
        Me.LabeltxtSobrenome.Text = "Sobrenome / Fantasia"
        Me.LabeltxtSobrenome.AutoSize = True
        '
        'txtSobrenome
        '
        Me.txtSobrenome.Location = New System.Drawing.Point(140, 68)
        Me.txtSobrenome.Name = "txtSobrenome"
        Me.txtSobrenome.Size = New System.Drawing.Size(300, 20)
        Me.txtSobrenome.TabIndex = 5
        '
        'LabeltxtCgcCpf
        '
        Me.LabeltxtCgcCpf.Location = New System.Drawing.Point(12, 99)
        Me.LabeltxtCgcCpf.Name = "LabeltxtCgcCpf"
        Me.LabeltxtCgcCpf.TabIndex = 6
        Me.LabeltxtCgcCpf.Text = "CPF / CNPJ"
        Me.LabeltxtCgcCpf.AutoSize = True
        '
        'txtCgcCpf
        '
        Me.txtCgcCpf.Location = New System.Drawing.Point(140, 96)
        Me.txtCgcCpf.Name = "txtCgcCpf"
        Me.txtCgcCpf.Size = New System.Drawing.Size(160, 20)
        Me.txtCgcCpf.TabIndex = 7
        '
        'LabeltxtRgInscr
        '
        Me.LabeltxtRgInscr.Location = New System.Drawing.Point(12, 127)
        Me.LabeltxtRgInscr.Name = "LabeltxtRgInscr"
        Me.LabeltxtRgInscr.TabIndex = 8
        Me.LabeltxtRgInscr.Text = "RG / I.E."
        Me.LabeltxtRgInscr.AutoSize = True
        '
        'txtRgInscr
        '
        Me.txtRgInscr.Location = New System.Drawing.Point(140, 124)
        Me.txtRgInscr.Name = "txtRgInscr"
        Me.txtRgInscr.Size = New System.Drawing.Size(160, 20)
        Me.txtRgInscr.TabIndex = 9
        '
        'LabeltxtEmail
        '
        Me.LabeltxtEmail.Location = New System.Drawing.Point(12, 155)
        Me.LabeltxtEmail.Name = "LabeltxtEmail"
        Me.LabeltxtEmail.TabIndex = 10
        Me.LabeltxtEmail.Text = "E-mail"
        Me.LabeltxtEmail.AutoSize = True
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(140, 152)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(300, 20)
        Me.txtEmail.TabIndex = 11
        '
        'LabeltxtLimiteCredito
        '
        Me.LabeltxtLimiteCredito.Location = New System.Drawing.Point(12, 183)
        Me.LabeltxtLimiteCredito.Name = "LabeltxtLimiteCredito"
        Me.LabeltxtLimiteCredito.TabIndex = 12
        Me.LabeltxtLimiteCredito.Text = "Limite de Crédito"
        Me.LabeltxtLimiteCredito.AutoSize = True
        '
        'txtLimiteCredito
        '
        Me.txtLimiteCredito.Location = New System.Drawing.Point(140, 180)
        Me.txtLimiteCredito.Name = "txtLimiteCredito"
        Me.txtLimiteCredito.Size = New System.Drawing.Size(100, 20)
        Me.txtLimiteCredito.TabIndex = 13
        Me.txtLimiteCredito.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdGravar
        '
        Me.cmdGravar.Location = New System.Drawing.Point(234, 210)
        Me.cmdGravar.Name = "cmdGravar"
        Me.cmdGravar.Size = New System.Drawing.Size(100, 40)
        Me.cmdGravar.TabIndex = 14
        Me.cmdGravar.Text = "Gravar (F5)"
        '
        'cmdSair
        '
        Me.cmdSair.Location = New System.Drawing.Point(340, 210)
        Me.cmdSair.Name = "cmdSair"
        Me.cmdSair.Size = New System.Drawing.Size(100, 40)
        Me.cmdSair.TabIndex = 15
        Me.cmdSair.Text = "Sair (Esc)"
        '
        'FrmClientes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(460, 260)
        Me.Controls.Add(Me.LabeltxtCodigoCliente)
        Me.Controls.Add(Me.txtCodigoCliente)
        Me.Controls.Add(Me.LabeltxtRazaoSocial)
        Me.Controls.Add(Me.txtRazaoSocial)
        Me.Controls.Add(Me.LabeltxtSobrenome)
        Me.Controls.Add(Me.txtSobrenome)
        Me.Controls.Add(Me.LabeltxtCgcCpf)
        Me.Controls.Add(Me.txtCgcCpf)
        Me.Controls.Add(Me.LabeltxtRgInscr)
        Me.Controls.Add(Me.txtRgInscr)
        Me.Controls.Add(Me.LabeltxtEmail)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.LabeltxtLimiteCredito)
        Me.Controls.Add(Me.txtLimiteCredito)
        Me.Controls.Add(Me.cmdGravar)
        Me.Controls.Add(Me.cmdSair)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.KeyPreview = True
        Me.Name = "FrmClientes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cadastro de Clientes"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabeltxtCodigoCliente As System.Windows.Forms.Label
    Friend WithEvents txtCodigoCliente As System.Windows.Forms.TextBox
    Friend WithEvents LabeltxtRazaoSocial As System.Windows.Forms.Label
    Friend WithEvents txtRazaoSocial As System.Windows.Forms.TextBox
    Friend WithEvents LabeltxtSobrenome As System.Windows.Forms.Label
    Friend WithEvents txtSobrenome As System.Windows.Forms.TextBox
    Friend WithEvents LabeltxtCgcCpf As System.Windows.Forms.Label
    Friend WithEvents txtCgcCpf As System.Windows.Forms.TextBox
    Friend WithEvents LabeltxtRgInscr As System.Windows.Forms.Label
    Friend WithEvents txtRgInscr As System.Windows.Forms.TextBox
    Friend WithEvents LabeltxtEmail As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents LabeltxtLimiteCredito As System.Windows.Forms.Label
    Friend WithEvents txtLimiteCredito As System.Windows.Forms.TextBox
    Friend WithEvents cmdGravar As System.Windows.Forms.Button
    Friend WithEvents cmdSair As System.Windows.Forms.Button
End Class
End Namespace
