Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EnvioEmail
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents TxtNúmeroOrçamento As System.Windows.Forms.TextBox
    Friend WithEvents txtemail As System.Windows.Forms.TextBox
    Friend WithEvents TxtContato As System.Windows.Forms.TextBox
    Friend WithEvents txtarquivo As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAssunto As System.Windows.Forms.TextBox
    Friend WithEvents TxtMensagem As System.Windows.Forms.TextBox
    Friend WithEvents btSair As System.Windows.Forms.Button
    Friend WithEvents btLimpar As System.Windows.Forms.Button
    Friend WithEvents btnEnvia As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents OFD As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtDestino As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label


    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EnvioEmail))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtMensagem = New System.Windows.Forms.TextBox()
        Me.txtAssunto = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.OFD = New System.Windows.Forms.OpenFileDialog()
        Me.txtDestino = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btSair = New System.Windows.Forms.Button()
        Me.btnEnvia = New System.Windows.Forms.Button()
        Me.btLimpar = New System.Windows.Forms.Button()
        Me.TxtNúmeroOrçamento = New System.Windows.Forms.TextBox()
        Me.txtemail = New System.Windows.Forms.TextBox()
        Me.TxtContato = New System.Windows.Forms.TextBox()
        Me.txtarquivo = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "e-mail.ico")
        Me.ImageList1.Images.SetKeyName(3, "Configurar")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Assunto:"
        '
        'TxtMensagem
        '
        Me.TxtMensagem.Location = New System.Drawing.Point(11, 126)
        Me.TxtMensagem.Multiline = True
        Me.TxtMensagem.Name = "TxtMensagem"
        Me.TxtMensagem.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtMensagem.Size = New System.Drawing.Size(425, 78)
        Me.TxtMensagem.TabIndex = 10
        '
        'txtAssunto
        '
        Me.txtAssunto.Location = New System.Drawing.Point(63, 16)
        Me.txtAssunto.Name = "txtAssunto"
        Me.txtAssunto.Size = New System.Drawing.Size(375, 20)
        Me.txtAssunto.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 107)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 16)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Mensagem:"
        '
        'OFD
        '
        Me.OFD.FileName = "OpenFileDialog1"
        '
        'txtDestino
        '
        Me.txtDestino.Location = New System.Drawing.Point(63, 42)
        Me.txtDestino.Name = "txtDestino"
        Me.txtDestino.Size = New System.Drawing.Size(373, 20)
        Me.txtDestino.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "Para:"
        '
        'btSair
        '
        Me.btSair.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btSair.ImageIndex = 0
        Me.btSair.ImageList = Me.ImageList1
        Me.btSair.Location = New System.Drawing.Point(381, 210)
        Me.btSair.Name = "btSair"
        Me.btSair.Size = New System.Drawing.Size(56, 56)
        Me.btSair.TabIndex = 20
        Me.btSair.Text = "Sair"
        Me.btSair.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnEnvia
        '
        Me.btnEnvia.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnEnvia.ImageIndex = 2
        Me.btnEnvia.ImageList = Me.ImageList1
        Me.btnEnvia.Location = New System.Drawing.Point(12, 211)
        Me.btnEnvia.Name = "btnEnvia"
        Me.btnEnvia.Size = New System.Drawing.Size(56, 56)
        Me.btnEnvia.TabIndex = 15
        Me.btnEnvia.Text = "Enviar"
        Me.btnEnvia.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btLimpar
        '
        Me.btLimpar.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btLimpar.ImageIndex = 1
        Me.btLimpar.ImageList = Me.ImageList1
        Me.btLimpar.Location = New System.Drawing.Point(65, 212)
        Me.btLimpar.Name = "btLimpar"
        Me.btLimpar.Size = New System.Drawing.Size(59, 55)
        Me.btLimpar.TabIndex = 16
        Me.btLimpar.Text = "Limpar"
        Me.btLimpar.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'TxtNúmeroOrçamento
        '
        Me.TxtNúmeroOrçamento.Location = New System.Drawing.Point(156, 246)
        Me.TxtNúmeroOrçamento.Name = "TxtNúmeroOrçamento"
        Me.TxtNúmeroOrçamento.Size = New System.Drawing.Size(100, 20)
        Me.TxtNúmeroOrçamento.TabIndex = 35
        Me.TxtNúmeroOrçamento.Visible = False
        '
        'txtemail
        '
        Me.txtemail.Location = New System.Drawing.Point(156, 220)
        Me.txtemail.Name = "txtemail"
        Me.txtemail.Size = New System.Drawing.Size(100, 20)
        Me.txtemail.TabIndex = 36
        Me.txtemail.Visible = False
        '
        'TxtContato
        '
        Me.TxtContato.Location = New System.Drawing.Point(262, 246)
        Me.TxtContato.Name = "TxtContato"
        Me.TxtContato.Size = New System.Drawing.Size(100, 20)
        Me.TxtContato.TabIndex = 37
        Me.TxtContato.Visible = False
        '
        'txtarquivo
        '
        Me.txtarquivo.Location = New System.Drawing.Point(262, 220)
        Me.txtarquivo.Name = "txtarquivo"
        Me.txtarquivo.Size = New System.Drawing.Size(100, 20)
        Me.txtarquivo.TabIndex = 38
        Me.txtarquivo.Visible = False
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button1.Location = New System.Drawing.Point(123, 212)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(63, 55)
        Me.Button1.TabIndex = 39
        Me.Button1.Text = "Configurar"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.Visible = False
        '
        'EnvioEmail
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(448, 279)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.txtarquivo)
        Me.Controls.Add(Me.TxtContato)
        Me.Controls.Add(Me.txtemail)
        Me.Controls.Add(Me.TxtNúmeroOrçamento)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDestino)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btSair)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnEnvia)
        Me.Controls.Add(Me.btLimpar)
        Me.Controls.Add(Me.txtAssunto)
        Me.Controls.Add(Me.TxtMensagem)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EnvioEmail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "E-Mail"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
