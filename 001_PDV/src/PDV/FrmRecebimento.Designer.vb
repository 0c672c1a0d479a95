Namespace Pdv
Partial Class FrmRecebimento
    Inherits System.Windows.Forms.Form

    'Controles declarados em FrmRecebimento.vb; os valores ficam à direita de cada título.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.text6 = New System.Windows.Forms.TextBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.TxtDinheiro = New System.Windows.Forms.TextBox()
        Me.TxtCheque = New System.Windows.Forms.TextBox()
        Me.TxtCartãoDebito = New System.Windows.Forms.TextBox()
        Me.TxtCartãoCrédito = New System.Windows.Forms.TextBox()
        Me.TxtOutros = New System.Windows.Forms.TextBox()
        Me.TxtTotal = New System.Windows.Forms.TextBox()
        Me.TxtRecebido = New System.Windows.Forms.TextBox()
        Me.txtTroco = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblValorStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Bold)
        Me.Label6.Location = New System.Drawing.Point(12, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(560, 30)
        Me.Label6.Text = "Recebimento"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!)
        Me.TextBox1.Location = New System.Drawing.Point(12, 50)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(200, 29)
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.TabStop = False
        Me.TextBox1.Text = "Dinheiro"
        '
        'TxtDinheiro
        '
        Me.TxtDinheiro.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold)
        Me.TxtDinheiro.Location = New System.Drawing.Point(220, 50)
        Me.TxtDinheiro.Name = "TxtDinheiro"
        Me.TxtDinheiro.Size = New System.Drawing.Size(160, 29)
        Me.TxtDinheiro.TabIndex = 0
        Me.TxtDinheiro.Text = "0,00"
        Me.TxtDinheiro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox2
        '
        Me.TextBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!)
        Me.TextBox2.Location = New System.Drawing.Point(12, 86)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(200, 29)
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.TabStop = False
        Me.TextBox2.Text = "Cheque"
        '
        'TxtCheque
        '
        Me.TxtCheque.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold)
        Me.TxtCheque.Location = New System.Drawing.Point(220, 86)
        Me.TxtCheque.Name = "TxtCheque"
        Me.TxtCheque.Size = New System.Drawing.Size(160, 29)
        Me.TxtCheque.TabIndex = 1
        Me.TxtCheque.Text = "0,00"
        Me.TxtCheque.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox3
        '
        Me.TextBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!)
        Me.TextBox3.Location = New System.Drawing.Point(12, 122)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(200, 29)
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.TabStop = False
        Me.TextBox3.Text = "Cartão Débito"
        '
        'TxtCartãoDebito
        '
        Me.TxtCartãoDebito.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold)
        Me.TxtCartãoDebito.Location = New System.Drawing.Point(220, 122)
        Me.TxtCartãoDebito.Name = "TxtCartãoDebito"
        Me.TxtCartãoDebito.Size = New System.Drawing.Size(160, 29)
        Me.TxtCartãoDebito.TabIndex = 2
        Me.TxtCartãoDebito.Text = "0,00"
        Me.TxtCartãoDebito.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'text6
        '
        Me.text6.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!)
        Me.text6.Location = New System.Drawing.Point(12, 158)
        Me.text6.Name = "text6"
        Me.text6.Size = New System.Drawing.Size(200, 29)
        Me.text6.ReadOnly = True
        Me.text6.TabStop = False
        Me.text6.Text = "Cartão Crédito"
        '
        'TxtCartãoCrédito
        '
        Me.TxtCartãoCrédito.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold)
        Me.TxtCartãoCrédito.Location = New System.Drawing.Point(220, 158)
        Me.TxtCartãoCrédito.Name = "TxtCartãoCrédito"
        Me.TxtCartãoCrédito.Size = New System.Drawing.Size(160, 29)
        Me.TxtCartãoCrédito.TabIndex = 3
        Me.TxtCartãoCrédito.Text = "0,00"
        Me.TxtCartãoCrédito.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox5
        '
        Me.TextBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!)
        Me.TextBox5.Location = New System.Drawing.Point(12, 194)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(200, 29)
        Me.TextBox5.ReadOnly = True
        Me.TextBox5.TabStop = False
        Me.TextBox5.Text = "Outros"
        '
        'TxtOutros
        '
        Me.TxtOutros.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold)
        Me.TxtOutros.Location = New System.Drawing.Point(220, 194)
        Me.TxtOutros.Name = "TxtOutros"
        Me.TxtOutros.Size = New System.Drawing.Size(160, 29)
        Me.TxtOutros.TabIndex = 4
        Me.TxtOutros.Text = "0,00"
        Me.TxtOutros.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox10
        '
        Me.TextBox10.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!)
        Me.TextBox10.Location = New System.Drawing.Point(12, 240)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(200, 29)
        Me.TextBox10.ReadOnly = True
        Me.TextBox10.TabStop = False
        Me.TextBox10.Text = "Total"
        '
        'TxtTotal
        '
        Me.TxtTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold)
        Me.TxtTotal.Location = New System.Drawing.Point(220, 240)
        Me.TxtTotal.Name = "TxtTotal"
        Me.TxtTotal.Size = New System.Drawing.Size(160, 29)
        Me.TxtTotal.TabIndex = 5
        Me.TxtTotal.Text = "0,00"
        Me.TxtTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox8
        '
        Me.TextBox8.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!)
        Me.TextBox8.Location = New System.Drawing.Point(12, 276)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(200, 29)
        Me.TextBox8.ReadOnly = True
        Me.TextBox8.TabStop = False
        Me.TextBox8.Text = "Recebido"
        '
        'TxtRecebido
        '
        Me.TxtRecebido.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold)
        Me.TxtRecebido.Location = New System.Drawing.Point(220, 276)
        Me.TxtRecebido.Name = "TxtRecebido"
        Me.TxtRecebido.Size = New System.Drawing.Size(160, 29)
        Me.TxtRecebido.TabIndex = 6
        Me.TxtRecebido.Text = "0,00"
        Me.TxtRecebido.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox9
        '
        Me.TextBox9.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!)
        Me.TextBox9.Location = New System.Drawing.Point(12, 312)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(200, 29)
        Me.TextBox9.ReadOnly = True
        Me.TextBox9.TabStop = False
        Me.TextBox9.Text = "Troco"
        '
        'txtTroco
        '
        Me.txtTroco.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold)
        Me.txtTroco.Location = New System.Drawing.Point(220, 312)
        Me.txtTroco.Name = "txtTroco"
        Me.txtTroco.Size = New System.Drawing.Size(160, 29)
        Me.txtTroco.TabIndex = 7
        Me.txtTroco.Text = "0,00"
        Me.txtTroco.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblValorStatus
        '
        Me.lblValorStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblValorStatus.ForeColor = System.Drawing.Color.Red
        Me.lblValorStatus.Location = New System.Drawing.Point(12, 348)
        Me.lblValorStatus.Name = "lblValorStatus"
        Me.lblValorStatus.Size = New System.Drawing.Size(368, 24)
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(400, 50)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(172, 36)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "Confirmar"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(400, 88)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(172, 16)
        Me.Label1.Text = "F5 - Confirmar"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(400, 110)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(172, 36)
        Me.Button5.TabIndex = 9
        Me.Button5.Text = "Fiscal"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(400, 148)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(172, 16)
        Me.Label5.Text = "F7 - Fiscal"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(400, 170)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(172, 36)
        Me.Button3.TabIndex = 10
        Me.Button3.Text = "Cupom ECF"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(400, 208)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(172, 16)
        Me.Label3.Text = "F8 - Cupom ECF"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(400, 230)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(172, 36)
        Me.Button2.TabIndex = 11
        Me.Button2.Text = "Imprimir"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(400, 268)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(172, 16)
        Me.Label2.Text = "F9 - Imprimir"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(400, 290)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(172, 36)
        Me.Button4.TabIndex = 12
        Me.Button4.Text = "Finalizar"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(400, 328)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(172, 16)
        Me.Label4.Text = "F12 - Finalizar"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(400, 350)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(172, 16)
        Me.Label7.Text = "Esc - Voltar"
        '
        'FrmRecebimento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 390)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.text6)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.TextBox10)
        Me.Controls.Add(Me.TextBox8)
        Me.Controls.Add(Me.TextBox9)
        Me.Controls.Add(Me.TxtDinheiro)
        Me.Controls.Add(Me.TxtCheque)
        Me.Controls.Add(Me.TxtCartãoDebito)
        Me.Controls.Add(Me.TxtCartãoCrédito)
        Me.Controls.Add(Me.TxtOutros)
        Me.Controls.Add(Me.TxtTotal)
        Me.Controls.Add(Me.TxtRecebido)
        Me.Controls.Add(Me.txtTroco)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblValorStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRecebimento"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Recebimento"
        Me.ResumeLayout(False)
        Me.PerformLayout()
        'Eventos das caixas de valor cujos métodos não trazem Handles.
        AddHandler Me.TxtDinheiro.GotFocus, AddressOf TxtDinheiro_GotFocus
        AddHandler Me.TxtDinheiro.KeyDown, AddressOf TxtDinheiro_KeyDown
        AddHandler Me.TxtDinheiro.MouseClick, AddressOf TxtDinheiro_MouseClick
        AddHandler Me.TxtCheque.GotFocus, AddressOf TxtCheque_GotFocus
        AddHandler Me.TxtCheque.KeyDown, AddressOf TxtCheque_KeyDown
        AddHandler Me.TxtCheque.MouseClick, AddressOf TxtCheque_MouseClick
        AddHandler Me.TxtCartãoDebito.GotFocus, AddressOf TxtCartãoDebito_GotFocus
        AddHandler Me.TxtCartãoDebito.KeyDown, AddressOf TxtCartãoDebito_KeyDown
        AddHandler Me.TxtCartãoDebito.MouseClick, AddressOf TxtCartãoDebito_MouseClick
        AddHandler Me.TxtCartãoCrédito.GotFocus, AddressOf TxtCartãoCrédito_GotFocus
        AddHandler Me.TxtCartãoCrédito.KeyDown, AddressOf TxtCartãoCrédito_KeyDown
        AddHandler Me.TxtCartãoCrédito.MouseClick, AddressOf TxtCartãoCrédito_MouseClick
        AddHandler Me.TxtDinheiro.TextChanged, AddressOf TxtDinheiro_TextChanged
        AddHandler Me.TxtCartãoCrédito.TextChanged, AddressOf TxtCartãoCrédito_TextChanged
        AddHandler Me.TxtCartãoCrédito.MouseDown, AddressOf TxtCartãoCrédito_MouseDown
    End Sub

End Class
End Namespace
