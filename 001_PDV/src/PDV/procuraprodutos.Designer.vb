Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class procuraprodutos
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtmarca As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CheckNaoListarZero As System.Windows.Forms.CheckBox
    Friend WithEvents CheckProcurarREFCodBarras As System.Windows.Forms.CheckBox
    Friend WithEvents btLimpar As System.Windows.Forms.Button
    Friend WithEvents txtLinha As System.Windows.Forms.ComboBox
    Friend WithEvents txtSetor As System.Windows.Forms.ComboBox
    Friend WithEvents txtProcurarPor As System.Windows.Forms.TextBox
    Friend WithEvents btProcurar As System.Windows.Forms.Button
    Friend WithEvents CheckProcurarOBS As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridViewProcuraProduto As GradePdv
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Inativos As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CheckListarZero As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents CheckEstMin As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(procuraprodutos))
        Me.CheckNaoListarZero = New System.Windows.Forms.CheckBox()
        Me.CheckProcurarREFCodBarras = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btLimpar = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.txtLinha = New System.Windows.Forms.ComboBox()
        Me.txtSetor = New System.Windows.Forms.ComboBox()
        Me.txtProcurarPor = New System.Windows.Forms.TextBox()
        Me.txtmarca = New System.Windows.Forms.ComboBox()
        Me.btProcurar = New System.Windows.Forms.Button()
        Me.CheckProcurarOBS = New System.Windows.Forms.CheckBox()
        Me.DataGridViewProcuraProduto = New GradePdv()
        Me.Inativos = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CheckListarZero = New System.Windows.Forms.CheckBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.CheckEstMin = New System.Windows.Forms.CheckBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        CType(Me.DataGridViewProcuraProduto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CheckNaoListarZero
        '
        Me.CheckNaoListarZero.ForeColor = System.Drawing.Color.Blue
        Me.CheckNaoListarZero.Location = New System.Drawing.Point(11, 225)
        Me.CheckNaoListarZero.Name = "CheckNaoListarZero"
        Me.CheckNaoListarZero.Size = New System.Drawing.Size(203, 17)
        Me.CheckNaoListarZero.TabIndex = 8
        Me.CheckNaoListarZero.Text = "Não Listar Estoque Zero/Negativo"
        '
        'CheckProcurarREFCodBarras
        '
        Me.CheckProcurarREFCodBarras.ForeColor = System.Drawing.Color.Blue
        Me.CheckProcurarREFCodBarras.Location = New System.Drawing.Point(12, 333)
        Me.CheckProcurarREFCodBarras.Name = "CheckProcurarREFCodBarras"
        Me.CheckProcurarREFCodBarras.Size = New System.Drawing.Size(160, 16)
        Me.CheckProcurarREFCodBarras.TabIndex = 7
        Me.CheckProcurarREFCodBarras.Text = "Procurar em Ref/CdBarras"
        Me.CheckProcurarREFCodBarras.Visible = False
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.Location = New System.Drawing.Point(8, 87)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 14)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Marca"
        Me.Label4.Visible = False
        '
        'Label5
        '
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.Location = New System.Drawing.Point(9, 133)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Procurar Por..."
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(8, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Linha"
        Me.Label2.Visible = False
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(7, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 14)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Setor"
        Me.Label3.Visible = False
        '
        'btLimpar
        '
        Me.btLimpar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btLimpar.ImageIndex = 1
        Me.btLimpar.ImageList = Me.ImageList1
        Me.btLimpar.Location = New System.Drawing.Point(8, 173)
        Me.btLimpar.Name = "btLimpar"
        Me.btLimpar.Size = New System.Drawing.Size(116, 46)
        Me.btLimpar.TabIndex = 4
        Me.btLimpar.Text = "Limpar F5"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Procurar.ico")
        Me.ImageList1.Images.SetKeyName(1, "limpar.ico")
        Me.ImageList1.Images.SetKeyName(2, "Localizar.ico")
        '
        'txtLinha
        '
        Me.txtLinha.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtLinha.DropDownWidth = 160
        Me.txtLinha.Location = New System.Drawing.Point(8, 23)
        Me.txtLinha.Name = "txtLinha"
        Me.txtLinha.Size = New System.Drawing.Size(231, 21)
        Me.txtLinha.Sorted = True
        Me.txtLinha.TabIndex = 1
        Me.txtLinha.Visible = False
        '
        'txtSetor
        '
        Me.txtSetor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtSetor.DropDownWidth = 160
        Me.txtSetor.Location = New System.Drawing.Point(8, 63)
        Me.txtSetor.Name = "txtSetor"
        Me.txtSetor.Size = New System.Drawing.Size(231, 21)
        Me.txtSetor.Sorted = True
        Me.txtSetor.TabIndex = 2
        Me.txtSetor.Visible = False
        '
        'txtProcurarPor
        '
        Me.txtProcurarPor.Location = New System.Drawing.Point(8, 150)
        Me.txtProcurarPor.Name = "txtProcurarPor"
        Me.txtProcurarPor.Size = New System.Drawing.Size(231, 20)
        Me.txtProcurarPor.TabIndex = 0
        '
        'txtmarca
        '
        Me.txtmarca.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtmarca.DropDownWidth = 160
        Me.txtmarca.Location = New System.Drawing.Point(8, 105)
        Me.txtmarca.Name = "txtmarca"
        Me.txtmarca.Size = New System.Drawing.Size(231, 21)
        Me.txtmarca.Sorted = True
        Me.txtmarca.TabIndex = 3
        Me.txtmarca.Visible = False
        '
        'btProcurar
        '
        Me.btProcurar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btProcurar.ImageKey = "Localizar.ico"
        Me.btProcurar.ImageList = Me.ImageList1
        Me.btProcurar.Location = New System.Drawing.Point(123, 173)
        Me.btProcurar.Name = "btProcurar"
        Me.btProcurar.Size = New System.Drawing.Size(116, 46)
        Me.btProcurar.TabIndex = 1
        Me.btProcurar.Text = "Procurar F6"
        '
        'CheckProcurarOBS
        '
        Me.CheckProcurarOBS.ForeColor = System.Drawing.Color.Blue
        Me.CheckProcurarOBS.Location = New System.Drawing.Point(12, 311)
        Me.CheckProcurarOBS.Name = "CheckProcurarOBS"
        Me.CheckProcurarOBS.Size = New System.Drawing.Size(152, 16)
        Me.CheckProcurarOBS.TabIndex = 6
        Me.CheckProcurarOBS.Text = "Procurar em Observação"
        Me.CheckProcurarOBS.Visible = False
        '
        'DataGridViewProcuraProduto
        '
        Me.DataGridViewProcuraProduto.AllowUserToAddRows = False
        Me.DataGridViewProcuraProduto.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewProcuraProduto.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewProcuraProduto.Location = New System.Drawing.Point(245, 7)
        Me.DataGridViewProcuraProduto.Name = "DataGridViewProcuraProduto"
        Me.DataGridViewProcuraProduto.ReadOnly = True
        Me.DataGridViewProcuraProduto.RowHeadersVisible = False
        Me.DataGridViewProcuraProduto.RowTemplate.Height = 30
        Me.DataGridViewProcuraProduto.Size = New System.Drawing.Size(883, 640)
        Me.DataGridViewProcuraProduto.TabIndex = 9
        '
        'Inativos
        '
        Me.Inativos.ForeColor = System.Drawing.Color.Blue
        Me.Inativos.Location = New System.Drawing.Point(12, 289)
        Me.Inativos.Name = "Inativos"
        Me.Inativos.Size = New System.Drawing.Size(152, 16)
        Me.Inativos.TabIndex = 16
        Me.Inativos.Text = "Não Listar Inativos"
        Me.Inativos.Visible = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button1.Location = New System.Drawing.Point(8, 601)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(102, 46)
        Me.Button1.TabIndex = 17
        Me.Button1.Text = "Cadastro  F2"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'CheckListarZero
        '
        Me.CheckListarZero.ForeColor = System.Drawing.Color.Blue
        Me.CheckListarZero.Location = New System.Drawing.Point(11, 248)
        Me.CheckListarZero.Name = "CheckListarZero"
        Me.CheckListarZero.Size = New System.Drawing.Size(228, 17)
        Me.CheckListarZero.TabIndex = 18
        Me.CheckListarZero.Text = "Listar Somente Estoque Zero/Negativo"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(8, 355)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(228, 170)
        Me.PictureBox1.TabIndex = 19
        Me.PictureBox1.TabStop = False
        '
        'CheckEstMin
        '
        Me.CheckEstMin.ForeColor = System.Drawing.Color.Blue
        Me.CheckEstMin.Location = New System.Drawing.Point(11, 267)
        Me.CheckEstMin.Name = "CheckEstMin"
        Me.CheckEstMin.Size = New System.Drawing.Size(160, 16)
        Me.CheckEstMin.TabIndex = 20
        Me.CheckEstMin.Text = "Estoque Mínimo"
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button2.Location = New System.Drawing.Point(8, 549)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(102, 46)
        Me.Button2.TabIndex = 21
        Me.Button2.Text = "Estoque  Lojas F10"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button2.Visible = False
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button3.Location = New System.Drawing.Point(116, 601)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(102, 46)
        Me.Button3.TabIndex = 22
        Me.Button3.Text = "Relatórios  F3"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'procuraprodutos
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1128, 651)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.CheckEstMin)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.CheckListarZero)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Inativos)
        Me.Controls.Add(Me.DataGridViewProcuraProduto)
        Me.Controls.Add(Me.CheckNaoListarZero)
        Me.Controls.Add(Me.CheckProcurarREFCodBarras)
        Me.Controls.Add(Me.CheckProcurarOBS)
        Me.Controls.Add(Me.btProcurar)
        Me.Controls.Add(Me.btLimpar)
        Me.Controls.Add(Me.txtProcurarPor)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtmarca)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtSetor)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtLinha)
        Me.Controls.Add(Me.Label2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "procuraprodutos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Procura"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.DataGridViewProcuraProduto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
