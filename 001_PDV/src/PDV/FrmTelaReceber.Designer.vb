Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTelaReceber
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
        Me.txtValorCompra = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblRestante = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboTipoRecebto = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtValorRecebto = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtTroco = New System.Windows.Forms.TextBox()
        Me.BtnConfirmar = New System.Windows.Forms.Button()
        Me.BtnCancelar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Valor da Compra"
        Me.Label1.AutoSize = True
        '
        'txtValorCompra
        '
        Me.txtValorCompra.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorCompra.Location = New System.Drawing.Point(200, 10)
        Me.txtValorCompra.Name = "txtValorCompra"
        Me.txtValorCompra.Size = New System.Drawing.Size(210, 38)
        Me.txtValorCompra.TabIndex = 1
        Me.txtValorCompra.ReadOnly = True
        Me.txtValorCompra.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 63)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Saldo a Receber"
        Me.Label5.AutoSize = True
        '
        'lblRestante
        '
        Me.lblRestante.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRestante.Location = New System.Drawing.Point(200, 58)
        Me.lblRestante.Name = "lblRestante"
        Me.lblRestante.Size = New System.Drawing.Size(210, 32)
        Me.lblRestante.TabIndex = 3
        Me.lblRestante.Text = "0,00"
        Me.lblRestante.ForeColor = System.Drawing.Color.Red
        Me.lblRestante.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 111)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Forma de Pagamento"
        Me.Label2.AutoSize = True
        '
        'ComboTipoRecebto
        '
        Me.ComboTipoRecebto.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboTipoRecebto.Location = New System.Drawing.Point(200, 106)
        Me.ComboTipoRecebto.Name = "ComboTipoRecebto"
        Me.ComboTipoRecebto.Size = New System.Drawing.Size(210, 32)
        Me.ComboTipoRecebto.TabIndex = 5
        Me.ComboTipoRecebto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboTipoRecebto.Items.AddRange(New Object() {"Dinheiro", "Cheque", "Cartão Débito", "Cartão Crédito", "Outros"})
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 159)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Valor Recebido"
        Me.Label3.AutoSize = True
        '
        'txtValorRecebto
        '
        Me.txtValorRecebto.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValorRecebto.Location = New System.Drawing.Point(200, 154)
        Me.txtValorRecebto.Name = "txtValorRecebto"
        Me.txtValorRecebto.Size = New System.Drawing.Size(210, 38)
        Me.txtValorRecebto.TabIndex = 7
        Me.txtValorRecebto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 207)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Troco"
        Me.Label4.AutoSize = True
        '
        'txtTroco
        '
        Me.txtTroco.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTroco.Location = New System.Drawing.Point(200, 202)
        Me.txtTroco.Name = "txtTroco"
        Me.txtTroco.Size = New System.Drawing.Size(210, 38)
        Me.txtTroco.TabIndex = 9
        Me.txtTroco.Text = "0,00"
        Me.txtTroco.ReadOnly = True
        Me.txtTroco.ForeColor = System.Drawing.Color.Blue
        Me.txtTroco.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BtnConfirmar
        '
        Me.BtnConfirmar.Location = New System.Drawing.Point(200, 260)
        Me.BtnConfirmar.Name = "BtnConfirmar"
        Me.BtnConfirmar.Size = New System.Drawing.Size(100, 45)
        Me.BtnConfirmar.TabIndex = 10
        Me.BtnConfirmar.Text = "Confirmar (Enter)"
        '
        'BtnCancelar
        '
        Me.BtnCancelar.Location = New System.Drawing.Point(310, 260)
        Me.BtnCancelar.Name = "BtnCancelar"
        Me.BtnCancelar.Size = New System.Drawing.Size(100, 45)
        Me.BtnCancelar.TabIndex = 11
        Me.BtnCancelar.Text = "Sair (Esc)"
        '
        'FrmTelaReceber
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(430, 330)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtValorCompra)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblRestante)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboTipoRecebto)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtValorRecebto)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtTroco)
        Me.Controls.Add(Me.BtnConfirmar)
        Me.Controls.Add(Me.BtnCancelar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.KeyPreview = True
        Me.Name = "FrmTelaReceber"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Recebimento"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtValorCompra As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblRestante As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboTipoRecebto As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtValorRecebto As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtTroco As System.Windows.Forms.TextBox
    Friend WithEvents BtnConfirmar As System.Windows.Forms.Button
    Friend WithEvents BtnCancelar As System.Windows.Forms.Button
End Class
End Namespace
