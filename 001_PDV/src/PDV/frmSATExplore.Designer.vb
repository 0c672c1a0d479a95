Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSATExplore
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSATExplore))
        Me.dgvPedidosSAT = New System.Windows.Forms.DataGridView()
        Me.groupbox = New System.Windows.Forms.GroupBox()
        Me.cmdRelatoriosSAT = New System.Windows.Forms.Button()
        Me.cboxSituacao = New System.Windows.Forms.ComboBox()
        Me.cmdReimprimirCFe = New System.Windows.Forms.Button()
        Me.cmdConfirma = New System.Windows.Forms.Button()
        Me.cmdCancelarCupom = New System.Windows.Forms.Button()
        Me.cmdReprocessarCupom = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdSair = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dateFinal = New System.Windows.Forms.DateTimePicker()
        Me.cmdConfigSAT = New System.Windows.Forms.Button()
        Me.dateInicial = New System.Windows.Forms.DateTimePicker()
        Me.txtProcura = New System.Windows.Forms.TextBox()
        Me.cboxFiltro = New System.Windows.Forms.ComboBox()
        Me.rtxtRetorno = New System.Windows.Forms.RichTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtValorCuponsSAT = New System.Windows.Forms.TextBox()
        CType(Me.dgvPedidosSAT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupbox.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvPedidosSAT
        '
        Me.dgvPedidosSAT.AllowUserToAddRows = False
        Me.dgvPedidosSAT.AllowUserToDeleteRows = False
        Me.dgvPedidosSAT.AllowUserToOrderColumns = True
        Me.dgvPedidosSAT.AllowUserToResizeColumns = False
        Me.dgvPedidosSAT.AllowUserToResizeRows = False
        Me.dgvPedidosSAT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPedidosSAT.Cursor = System.Windows.Forms.Cursors.Hand
        Me.dgvPedidosSAT.Location = New System.Drawing.Point(-2, 74)
        Me.dgvPedidosSAT.MaximumSize = New System.Drawing.Size(1023, 360)
        Me.dgvPedidosSAT.MinimumSize = New System.Drawing.Size(900, 360)
        Me.dgvPedidosSAT.Name = "dgvPedidosSAT"
        Me.dgvPedidosSAT.ReadOnly = True
        Me.dgvPedidosSAT.RowHeadersVisible = False
        Me.dgvPedidosSAT.Size = New System.Drawing.Size(1023, 360)
        Me.dgvPedidosSAT.TabIndex = 0
        '
        'groupbox
        '
        Me.groupbox.BackColor = System.Drawing.Color.Transparent
        Me.groupbox.Controls.Add(Me.cmdRelatoriosSAT)
        Me.groupbox.Controls.Add(Me.cboxSituacao)
        Me.groupbox.Controls.Add(Me.cmdReimprimirCFe)
        Me.groupbox.Controls.Add(Me.cmdConfirma)
        Me.groupbox.Controls.Add(Me.cmdCancelarCupom)
        Me.groupbox.Controls.Add(Me.cmdReprocessarCupom)
        Me.groupbox.Controls.Add(Me.Label3)
        Me.groupbox.Controls.Add(Me.cmdSair)
        Me.groupbox.Controls.Add(Me.Label2)
        Me.groupbox.Controls.Add(Me.Label1)
        Me.groupbox.Controls.Add(Me.dateFinal)
        Me.groupbox.Controls.Add(Me.cmdConfigSAT)
        Me.groupbox.Controls.Add(Me.dateInicial)
        Me.groupbox.Controls.Add(Me.txtProcura)
        Me.groupbox.Controls.Add(Me.cboxFiltro)
        Me.groupbox.Location = New System.Drawing.Point(-2, -8)
        Me.groupbox.Name = "groupbox"
        Me.groupbox.Size = New System.Drawing.Size(1023, 93)
        Me.groupbox.TabIndex = 1
        Me.groupbox.TabStop = False
        '
        'cmdRelatoriosSAT
        '
        Me.cmdRelatoriosSAT.BackColor = System.Drawing.Color.WhiteSmoke
        Me.cmdRelatoriosSAT.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdRelatoriosSAT.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdRelatoriosSAT.Location = New System.Drawing.Point(744, 12)
        Me.cmdRelatoriosSAT.Name = "cmdRelatoriosSAT"
        Me.cmdRelatoriosSAT.Size = New System.Drawing.Size(97, 63)
        Me.cmdRelatoriosSAT.TabIndex = 18
        Me.cmdRelatoriosSAT.Text = "&Relatórios"
        Me.cmdRelatoriosSAT.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdRelatoriosSAT.UseVisualStyleBackColor = False
        '
        'cboxSituacao
        '
        Me.cboxSituacao.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cboxSituacao.FormattingEnabled = True
        Me.cboxSituacao.Location = New System.Drawing.Point(9, 25)
        Me.cboxSituacao.Name = "cboxSituacao"
        Me.cboxSituacao.Size = New System.Drawing.Size(119, 21)
        Me.cboxSituacao.TabIndex = 12
        '
        'cmdReimprimirCFe
        '
        Me.cmdReimprimirCFe.BackColor = System.Drawing.Color.AliceBlue
        Me.cmdReimprimirCFe.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdReimprimirCFe.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdReimprimirCFe.ForeColor = System.Drawing.Color.DarkBlue
        Me.cmdReimprimirCFe.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdReimprimirCFe.Location = New System.Drawing.Point(538, 12)
        Me.cmdReimprimirCFe.Name = "cmdReimprimirCFe"
        Me.cmdReimprimirCFe.Size = New System.Drawing.Size(97, 63)
        Me.cmdReimprimirCFe.TabIndex = 17
        Me.cmdReimprimirCFe.Text = "Re&imprimir CFe"
        Me.cmdReimprimirCFe.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdReimprimirCFe.UseVisualStyleBackColor = False
        '
        'cmdConfirma
        '
        Me.cmdConfirma.BackColor = System.Drawing.Color.Transparent
        Me.cmdConfirma.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdConfirma.Location = New System.Drawing.Point(395, 22)
        Me.cmdConfirma.Name = "cmdConfirma"
        Me.cmdConfirma.Size = New System.Drawing.Size(34, 27)
        Me.cmdConfirma.TabIndex = 16
        Me.cmdConfirma.Text = "OK"
        Me.cmdConfirma.UseVisualStyleBackColor = False
        '
        'cmdCancelarCupom
        '
        Me.cmdCancelarCupom.BackColor = System.Drawing.Color.SeaShell
        Me.cmdCancelarCupom.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdCancelarCupom.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdCancelarCupom.ForeColor = System.Drawing.Color.Red
        Me.cmdCancelarCupom.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdCancelarCupom.Location = New System.Drawing.Point(641, 12)
        Me.cmdCancelarCupom.Name = "cmdCancelarCupom"
        Me.cmdCancelarCupom.Size = New System.Drawing.Size(97, 63)
        Me.cmdCancelarCupom.TabIndex = 15
        Me.cmdCancelarCupom.Text = "&Cancelar  CFe"
        Me.cmdCancelarCupom.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCancelarCupom.UseVisualStyleBackColor = False
        '
        'cmdReprocessarCupom
        '
        Me.cmdReprocessarCupom.BackColor = System.Drawing.Color.MintCream
        Me.cmdReprocessarCupom.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdReprocessarCupom.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdReprocessarCupom.ForeColor = System.Drawing.Color.ForestGreen
        Me.cmdReprocessarCupom.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdReprocessarCupom.Location = New System.Drawing.Point(435, 12)
        Me.cmdReprocessarCupom.Name = "cmdReprocessarCupom"
        Me.cmdReprocessarCupom.Size = New System.Drawing.Size(97, 63)
        Me.cmdReprocessarCupom.TabIndex = 14
        Me.cmdReprocessarCupom.Text = "&Reprocessar CFe"
        Me.cmdReprocessarCupom.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdReprocessarCupom.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(6, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Situação"
        '
        'cmdSair
        '
        Me.cmdSair.BackColor = System.Drawing.Color.Lavender
        Me.cmdSair.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdSair.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdSair.ForeColor = System.Drawing.Color.MidnightBlue
        Me.cmdSair.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSair.Location = New System.Drawing.Point(866, 17)
        Me.cmdSair.Name = "cmdSair"
        Me.cmdSair.Size = New System.Drawing.Size(70, 54)
        Me.cmdSair.TabIndex = 11
        Me.cmdSair.Text = "&Sair"
        Me.cmdSair.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdSair.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(263, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Até"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(135, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(23, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "De"
        '
        'dateFinal
        '
        Me.dateFinal.Cursor = System.Windows.Forms.Cursors.Hand
        Me.dateFinal.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dateFinal.Location = New System.Drawing.Point(292, 26)
        Me.dateFinal.Name = "dateFinal"
        Me.dateFinal.Size = New System.Drawing.Size(95, 20)
        Me.dateFinal.TabIndex = 8
        '
        'cmdConfigSAT
        '
        Me.cmdConfigSAT.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdConfigSAT.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmdConfigSAT.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdConfigSAT.ForeColor = System.Drawing.SystemColors.Desktop
        Me.cmdConfigSAT.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdConfigSAT.Location = New System.Drawing.Point(942, 17)
        Me.cmdConfigSAT.Name = "cmdConfigSAT"
        Me.cmdConfigSAT.Size = New System.Drawing.Size(70, 54)
        Me.cmdConfigSAT.TabIndex = 2
        Me.cmdConfigSAT.Text = "&Config SAT"
        Me.cmdConfigSAT.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdConfigSAT.UseVisualStyleBackColor = False
        '
        'dateInicial
        '
        Me.dateInicial.Cursor = System.Windows.Forms.Cursors.Hand
        Me.dateInicial.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dateInicial.Location = New System.Drawing.Point(162, 26)
        Me.dateInicial.Name = "dateInicial"
        Me.dateInicial.Size = New System.Drawing.Size(95, 20)
        Me.dateInicial.TabIndex = 7
        '
        'txtProcura
        '
        Me.txtProcura.Location = New System.Drawing.Point(134, 53)
        Me.txtProcura.Name = "txtProcura"
        Me.txtProcura.Size = New System.Drawing.Size(295, 20)
        Me.txtProcura.TabIndex = 6
        '
        'cboxFiltro
        '
        Me.cboxFiltro.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cboxFiltro.FormattingEnabled = True
        Me.cboxFiltro.Location = New System.Drawing.Point(9, 53)
        Me.cboxFiltro.Name = "cboxFiltro"
        Me.cboxFiltro.Size = New System.Drawing.Size(119, 21)
        Me.cboxFiltro.TabIndex = 4
        '
        'rtxtRetorno
        '
        Me.rtxtRetorno.Location = New System.Drawing.Point(-2, 475)
        Me.rtxtRetorno.Name = "rtxtRetorno"
        Me.rtxtRetorno.Size = New System.Drawing.Size(1023, 67)
        Me.rtxtRetorno.TabIndex = 2
        Me.rtxtRetorno.Text = ""
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(632, 440)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(166, 29)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Total Cupons"
        '
        'txtValorCuponsSAT
        '
        Me.txtValorCuponsSAT.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorCuponsSAT.Location = New System.Drawing.Point(800, 440)
        Me.txtValorCuponsSAT.Name = "txtValorCuponsSAT"
        Me.txtValorCuponsSAT.Size = New System.Drawing.Size(210, 30)
        Me.txtValorCuponsSAT.TabIndex = 4
        Me.txtValorCuponsSAT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmSATExplore
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Navy
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(1018, 542)
        Me.Controls.Add(Me.txtValorCuponsSAT)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.rtxtRetorno)
        Me.Controls.Add(Me.dgvPedidosSAT)
        Me.Controls.Add(Me.groupbox)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1034, 580)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1034, 580)
        Me.Name = "frmSATExplore"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "S@T-CFe"
        CType(Me.dgvPedidosSAT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupbox.ResumeLayout(False)
        Me.groupbox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgvPedidosSAT As DataGridView
    Friend WithEvents groupbox As GroupBox
    Friend WithEvents rtxtRetorno As RichTextBox
    Friend WithEvents cmdConfigSAT As Button
    Friend WithEvents txtProcura As TextBox
    Friend WithEvents cboxFiltro As ComboBox
    Friend WithEvents cmdSair As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents dateFinal As DateTimePicker
    Friend WithEvents dateInicial As DateTimePicker
    Friend WithEvents cboxSituacao As ComboBox
    Friend WithEvents cmdCancelarCupom As Button
    Friend WithEvents cmdReprocessarCupom As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents cmdConfirma As Button
    Friend WithEvents cmdReimprimirCFe As Button
    Friend WithEvents cmdRelatoriosSAT As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents txtValorCuponsSAT As TextBox
End Class
End Namespace
