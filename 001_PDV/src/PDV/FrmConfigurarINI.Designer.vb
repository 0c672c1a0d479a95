Namespace Pdv
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmConfigurarINI
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CheckListarInativos = New System.Windows.Forms.CheckBox()
        Me.CheckImprimirECFAcbr = New System.Windows.Forms.CheckBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.CheckBloquearPreços = New System.Windows.Forms.CheckBox()
        Me.CheckBloquearQtde = New System.Windows.Forms.CheckBox()
        Me.CheckResponsavelPorReceber = New System.Windows.Forms.CheckBox()
        Me.CheckPermitirQuantidade = New System.Windows.Forms.CheckBox()
        Me.CheckPermitirExcluirItens = New System.Windows.Forms.CheckBox()
        Me.CheckOffLine = New System.Windows.Forms.CheckBox()
        Me.DataAtualizaçãoOFFLine = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FormaPagtoPadrão = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckPagamentoPendente = New System.Windows.Forms.CheckBox()
        Me.CheckPermitirExcluirPedidos = New System.Windows.Forms.CheckBox()
        Me.CheckPedirObs = New System.Windows.Forms.CheckBox()
        Me.CheckSangria2Via = New System.Windows.Forms.CheckBox()
        Me.CheckQteInteiro = New System.Windows.Forms.CheckBox()
        Me.CheckConsultarEstoque = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtNCMpadrão = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtCSOSNPadrão = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtSenhaAdm = New System.Windows.Forms.TextBox()
        Me.CheckVerificarLimite = New System.Windows.Forms.CheckBox()
        Me.CheckRetira = New System.Windows.Forms.CheckBox()
        Me.CheckAtualizarEstoque = New System.Windows.Forms.CheckBox()
        Me.CheckProdutosBloqueio = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtImpressorapadrao = New System.Windows.Forms.ComboBox()
        Me.CheckUtilizarDescrição = New System.Windows.Forms.CheckBox()
        Me.CheckSatPerguntarImprimir = New System.Windows.Forms.CheckBox()
        Me.CheckListarEquipamentos = New System.Windows.Forms.CheckBox()
        Me.CheckListarComissão = New System.Windows.Forms.CheckBox()
        Me.CheckListarVendasOnLine = New System.Windows.Forms.CheckBox()
        Me.CheckAvisoEmitirSat = New System.Windows.Forms.CheckBox()
        Me.CheckAvisarPedidoSemSAT = New System.Windows.Forms.CheckBox()
        Me.CheckNFCe = New System.Windows.Forms.CheckBox()
        Me.CheckCalcularICMS = New System.Windows.Forms.CheckBox()
        Me.CheckDescontoBIcms = New System.Windows.Forms.CheckBox()
        Me.CheckRetirarIcmsBPisCofins = New System.Windows.Forms.CheckBox()
        Me.CheckSenhaFechamento = New System.Windows.Forms.CheckBox()
        Me.CheckImprimirDanfe = New System.Windows.Forms.CheckBox()
        Me.CheckReforma = New System.Windows.Forms.CheckBox()
        Me.CheckEstornoCaixa = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtEmailContabilidade = New System.Windows.Forms.TextBox()
        Me.CheckContingencia = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Image = My.Resources.Confirma__1_
        Me.Button1.Location = New System.Drawing.Point(12, 475)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 67)
        Me.Button1.TabIndex = 0
        Me.Button1.UseVisualStyleBackColor = True
        '
        'CheckListarInativos
        '
        Me.CheckListarInativos.AutoSize = True
        Me.CheckListarInativos.Location = New System.Drawing.Point(15, 35)
        Me.CheckListarInativos.Name = "CheckListarInativos"
        Me.CheckListarInativos.Size = New System.Drawing.Size(91, 17)
        Me.CheckListarInativos.TabIndex = 1
        Me.CheckListarInativos.Text = "Listar Inativos"
        Me.CheckListarInativos.UseVisualStyleBackColor = True
        '
        'CheckImprimirECFAcbr
        '
        Me.CheckImprimirECFAcbr.AutoSize = True
        Me.CheckImprimirECFAcbr.Location = New System.Drawing.Point(15, 18)
        Me.CheckImprimirECFAcbr.Name = "CheckImprimirECFAcbr"
        Me.CheckImprimirECFAcbr.Size = New System.Drawing.Size(117, 17)
        Me.CheckImprimirECFAcbr.TabIndex = 2
        Me.CheckImprimirECFAcbr.Text = "Imprimir ECT ACBR"
        Me.CheckImprimirECFAcbr.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Image = My.Resources.Sair__1_
        Me.Button2.Location = New System.Drawing.Point(346, 475)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 67)
        Me.Button2.TabIndex = 4
        Me.Button2.UseVisualStyleBackColor = True
        '
        'CheckBloquearPreços
        '
        Me.CheckBloquearPreços.AutoSize = True
        Me.CheckBloquearPreços.Location = New System.Drawing.Point(15, 52)
        Me.CheckBloquearPreços.Name = "CheckBloquearPreços"
        Me.CheckBloquearPreços.Size = New System.Drawing.Size(103, 17)
        Me.CheckBloquearPreços.TabIndex = 6
        Me.CheckBloquearPreços.Text = "Bloquear preços"
        Me.CheckBloquearPreços.UseVisualStyleBackColor = True
        '
        'CheckBloquearQtde
        '
        Me.CheckBloquearQtde.AutoSize = True
        Me.CheckBloquearQtde.Location = New System.Drawing.Point(15, 69)
        Me.CheckBloquearQtde.Name = "CheckBloquearQtde"
        Me.CheckBloquearQtde.Size = New System.Drawing.Size(124, 17)
        Me.CheckBloquearQtde.TabIndex = 5
        Me.CheckBloquearQtde.Text = "Bloquear quantidade"
        Me.CheckBloquearQtde.UseVisualStyleBackColor = True
        '
        'CheckResponsavelPorReceber
        '
        Me.CheckResponsavelPorReceber.AutoSize = True
        Me.CheckResponsavelPorReceber.Location = New System.Drawing.Point(15, 85)
        Me.CheckResponsavelPorReceber.Name = "CheckResponsavelPorReceber"
        Me.CheckResponsavelPorReceber.Size = New System.Drawing.Size(207, 17)
        Me.CheckResponsavelPorReceber.TabIndex = 8
        Me.CheckResponsavelPorReceber.Text = "Solicitar responsável pelo recebimento"
        Me.CheckResponsavelPorReceber.UseVisualStyleBackColor = True
        '
        'CheckPermitirQuantidade
        '
        Me.CheckPermitirQuantidade.AutoSize = True
        Me.CheckPermitirQuantidade.Location = New System.Drawing.Point(15, 102)
        Me.CheckPermitirQuantidade.Name = "CheckPermitirQuantidade"
        Me.CheckPermitirQuantidade.Size = New System.Drawing.Size(147, 17)
        Me.CheckPermitirQuantidade.TabIndex = 7
        Me.CheckPermitirQuantidade.Text = "Permitir digitar quantidade"
        Me.CheckPermitirQuantidade.UseVisualStyleBackColor = True
        '
        'CheckPermitirExcluirItens
        '
        Me.CheckPermitirExcluirItens.AutoSize = True
        Me.CheckPermitirExcluirItens.Location = New System.Drawing.Point(15, 118)
        Me.CheckPermitirExcluirItens.Name = "CheckPermitirExcluirItens"
        Me.CheckPermitirExcluirItens.Size = New System.Drawing.Size(118, 17)
        Me.CheckPermitirExcluirItens.TabIndex = 9
        Me.CheckPermitirExcluirItens.Text = "Permitir excluir itens"
        Me.CheckPermitirExcluirItens.UseVisualStyleBackColor = True
        '
        'CheckOffLine
        '
        Me.CheckOffLine.AutoSize = True
        Me.CheckOffLine.Location = New System.Drawing.Point(235, 25)
        Me.CheckOffLine.Name = "CheckOffLine"
        Me.CheckOffLine.Size = New System.Drawing.Size(143, 17)
        Me.CheckOffLine.TabIndex = 10
        Me.CheckOffLine.Text = "Utilizar Sistema OFF-Line"
        Me.CheckOffLine.UseVisualStyleBackColor = True
        '
        'DataAtualizaçãoOFFLine
        '
        Me.DataAtualizaçãoOFFLine.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DataAtualizaçãoOFFLine.Location = New System.Drawing.Point(257, 64)
        Me.DataAtualizaçãoOFFLine.Name = "DataAtualizaçãoOFFLine"
        Me.DataAtualizaçãoOFFLine.Size = New System.Drawing.Size(113, 20)
        Me.DataAtualizaçãoOFFLine.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(254, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Data Atualização Produtos"
        '
        'FormaPagtoPadrão
        '
        Me.FormaPagtoPadrão.Location = New System.Drawing.Point(235, 151)
        Me.FormaPagtoPadrão.Name = "FormaPagtoPadrão"
        Me.FormaPagtoPadrão.Size = New System.Drawing.Size(140, 20)
        Me.FormaPagtoPadrão.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(232, 135)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(143, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Forma de pagamento padrão"
        '
        'CheckPagamentoPendente
        '
        Me.CheckPagamentoPendente.AutoSize = True
        Me.CheckPagamentoPendente.Location = New System.Drawing.Point(235, 115)
        Me.CheckPagamentoPendente.Name = "CheckPagamentoPendente"
        Me.CheckPagamentoPendente.Size = New System.Drawing.Size(168, 17)
        Me.CheckPagamentoPendente.TabIndex = 15
        Me.CheckPagamentoPendente.Text = "Verificar pagamento pendente"
        Me.CheckPagamentoPendente.UseVisualStyleBackColor = True
        '
        'CheckPermitirExcluirPedidos
        '
        Me.CheckPermitirExcluirPedidos.AutoSize = True
        Me.CheckPermitirExcluirPedidos.Location = New System.Drawing.Point(235, 94)
        Me.CheckPermitirExcluirPedidos.Name = "CheckPermitirExcluirPedidos"
        Me.CheckPermitirExcluirPedidos.Size = New System.Drawing.Size(133, 17)
        Me.CheckPermitirExcluirPedidos.TabIndex = 16
        Me.CheckPermitirExcluirPedidos.Text = "Permitir excluir pedidos"
        Me.CheckPermitirExcluirPedidos.UseVisualStyleBackColor = True
        '
        'CheckPedirObs
        '
        Me.CheckPedirObs.AutoSize = True
        Me.CheckPedirObs.Location = New System.Drawing.Point(15, 2)
        Me.CheckPedirObs.Name = "CheckPedirObs"
        Me.CheckPedirObs.Size = New System.Drawing.Size(185, 17)
        Me.CheckPedirObs.TabIndex = 17
        Me.CheckPedirObs.Text = "Pedir observação no recebimento"
        Me.CheckPedirObs.UseVisualStyleBackColor = True
        '
        'CheckSangria2Via
        '
        Me.CheckSangria2Via.AutoSize = True
        Me.CheckSangria2Via.Location = New System.Drawing.Point(235, 2)
        Me.CheckSangria2Via.Name = "CheckSangria2Via"
        Me.CheckSangria2Via.Size = New System.Drawing.Size(133, 17)
        Me.CheckSangria2Via.TabIndex = 18
        Me.CheckSangria2Via.Text = "Imprimir 2a Via Sangria"
        Me.CheckSangria2Via.UseVisualStyleBackColor = True
        '
        'CheckQteInteiro
        '
        Me.CheckQteInteiro.AutoSize = True
        Me.CheckQteInteiro.Location = New System.Drawing.Point(15, 134)
        Me.CheckQteInteiro.Name = "CheckQteInteiro"
        Me.CheckQteInteiro.Size = New System.Drawing.Size(190, 17)
        Me.CheckQteInteiro.TabIndex = 19
        Me.CheckQteInteiro.Text = "Permitir somente quantidade inteiro"
        Me.CheckQteInteiro.UseVisualStyleBackColor = True
        '
        'CheckConsultarEstoque
        '
        Me.CheckConsultarEstoque.AutoSize = True
        Me.CheckConsultarEstoque.Location = New System.Drawing.Point(235, 177)
        Me.CheckConsultarEstoque.Name = "CheckConsultarEstoque"
        Me.CheckConsultarEstoque.Size = New System.Drawing.Size(162, 17)
        Me.CheckConsultarEstoque.TabIndex = 20
        Me.CheckConsultarEstoque.Text = "Consultar estoque entre lojas"
        Me.CheckConsultarEstoque.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 223)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 13)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "NCM padrão"
        '
        'txtNCMpadrão
        '
        Me.txtNCMpadrão.Location = New System.Drawing.Point(12, 239)
        Me.txtNCMpadrão.Name = "txtNCMpadrão"
        Me.txtNCMpadrão.Size = New System.Drawing.Size(106, 20)
        Me.txtNCMpadrão.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(121, 223)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 13)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "CSOSN padrão"
        '
        'txtCSOSNPadrão
        '
        Me.txtCSOSNPadrão.Location = New System.Drawing.Point(124, 239)
        Me.txtCSOSNPadrão.Name = "txtCSOSNPadrão"
        Me.txtCSOSNPadrão.Size = New System.Drawing.Size(77, 20)
        Me.txtCSOSNPadrão.TabIndex = 23
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 262)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 13)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Senha Administrador"
        '
        'txtSenhaAdm
        '
        Me.txtSenhaAdm.Location = New System.Drawing.Point(12, 278)
        Me.txtSenhaAdm.Name = "txtSenhaAdm"
        Me.txtSenhaAdm.Size = New System.Drawing.Size(188, 20)
        Me.txtSenhaAdm.TabIndex = 25
        '
        'CheckVerificarLimite
        '
        Me.CheckVerificarLimite.AutoSize = True
        Me.CheckVerificarLimite.Location = New System.Drawing.Point(235, 200)
        Me.CheckVerificarLimite.Name = "CheckVerificarLimite"
        Me.CheckVerificarLimite.Size = New System.Drawing.Size(180, 17)
        Me.CheckVerificarLimite.TabIndex = 27
        Me.CheckVerificarLimite.Text = "Verificar limite de crédito On Line"
        Me.CheckVerificarLimite.UseVisualStyleBackColor = True
        '
        'CheckRetira
        '
        Me.CheckRetira.AutoSize = True
        Me.CheckRetira.Location = New System.Drawing.Point(235, 223)
        Me.CheckRetira.Name = "CheckRetira"
        Me.CheckRetira.Size = New System.Drawing.Size(141, 17)
        Me.CheckRetira.TabIndex = 28
        Me.CheckRetira.Text = "Gerar retira para clientes"
        Me.CheckRetira.UseVisualStyleBackColor = True
        '
        'CheckAtualizarEstoque
        '
        Me.CheckAtualizarEstoque.AutoSize = True
        Me.CheckAtualizarEstoque.Location = New System.Drawing.Point(234, 246)
        Me.CheckAtualizarEstoque.Name = "CheckAtualizarEstoque"
        Me.CheckAtualizarEstoque.Size = New System.Drawing.Size(107, 17)
        Me.CheckAtualizarEstoque.TabIndex = 29
        Me.CheckAtualizarEstoque.Text = "Atualizar estoque"
        Me.CheckAtualizarEstoque.UseVisualStyleBackColor = True
        '
        'CheckProdutosBloqueio
        '
        Me.CheckProdutosBloqueio.AutoSize = True
        Me.CheckProdutosBloqueio.Location = New System.Drawing.Point(234, 268)
        Me.CheckProdutosBloqueio.Name = "CheckProdutosBloqueio"
        Me.CheckProdutosBloqueio.Size = New System.Drawing.Size(187, 17)
        Me.CheckProdutosBloqueio.TabIndex = 30
        Me.CheckProdutosBloqueio.Text = "Não permitir Cadastro de Produtos"
        Me.CheckProdutosBloqueio.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(9, 301)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(94, 13)
        Me.Label6.TabIndex = 32
        Me.Label6.Text = "Impressora padrão"
        '
        'txtImpressorapadrao
        '
        Me.txtImpressorapadrao.FormattingEnabled = True
        Me.txtImpressorapadrao.Location = New System.Drawing.Point(11, 317)
        Me.txtImpressorapadrao.Name = "txtImpressorapadrao"
        Me.txtImpressorapadrao.Size = New System.Drawing.Size(193, 21)
        Me.txtImpressorapadrao.TabIndex = 33
        '
        'CheckUtilizarDescrição
        '
        Me.CheckUtilizarDescrição.AutoSize = True
        Me.CheckUtilizarDescrição.Location = New System.Drawing.Point(235, 291)
        Me.CheckUtilizarDescrição.Name = "CheckUtilizarDescrição"
        Me.CheckUtilizarDescrição.Size = New System.Drawing.Size(170, 17)
        Me.CheckUtilizarDescrição.TabIndex = 34
        Me.CheckUtilizarDescrição.Text = "Utilizar código como descrição"
        Me.CheckUtilizarDescrição.UseVisualStyleBackColor = True
        '
        'CheckSatPerguntarImprimir
        '
        Me.CheckSatPerguntarImprimir.AutoSize = True
        Me.CheckSatPerguntarImprimir.Location = New System.Drawing.Point(235, 314)
        Me.CheckSatPerguntarImprimir.Name = "CheckSatPerguntarImprimir"
        Me.CheckSatPerguntarImprimir.Size = New System.Drawing.Size(162, 17)
        Me.CheckSatPerguntarImprimir.TabIndex = 35
        Me.CheckSatPerguntarImprimir.Text = "SAT - perguntar para imprimir"
        Me.CheckSatPerguntarImprimir.UseVisualStyleBackColor = True
        '
        'CheckListarEquipamentos
        '
        Me.CheckListarEquipamentos.AutoSize = True
        Me.CheckListarEquipamentos.Location = New System.Drawing.Point(234, 337)
        Me.CheckListarEquipamentos.Name = "CheckListarEquipamentos"
        Me.CheckListarEquipamentos.Size = New System.Drawing.Size(120, 17)
        Me.CheckListarEquipamentos.TabIndex = 36
        Me.CheckListarEquipamentos.Text = "Listar equipamentos"
        Me.CheckListarEquipamentos.UseVisualStyleBackColor = True
        '
        'CheckListarComissão
        '
        Me.CheckListarComissão.AutoSize = True
        Me.CheckListarComissão.Location = New System.Drawing.Point(235, 360)
        Me.CheckListarComissão.Name = "CheckListarComissão"
        Me.CheckListarComissão.Size = New System.Drawing.Size(99, 17)
        Me.CheckListarComissão.TabIndex = 37
        Me.CheckListarComissão.Text = "Listar Comissão"
        Me.CheckListarComissão.UseVisualStyleBackColor = True
        '
        'CheckListarVendasOnLine
        '
        Me.CheckListarVendasOnLine.AutoSize = True
        Me.CheckListarVendasOnLine.Location = New System.Drawing.Point(235, 383)
        Me.CheckListarVendasOnLine.Name = "CheckListarVendasOnLine"
        Me.CheckListarVendasOnLine.Size = New System.Drawing.Size(130, 17)
        Me.CheckListarVendasOnLine.TabIndex = 38
        Me.CheckListarVendasOnLine.Text = "Listar Vendas On Line"
        Me.CheckListarVendasOnLine.UseVisualStyleBackColor = True
        '
        'CheckAvisoEmitirSat
        '
        Me.CheckAvisoEmitirSat.AutoSize = True
        Me.CheckAvisoEmitirSat.Location = New System.Drawing.Point(11, 344)
        Me.CheckAvisoEmitirSat.Name = "CheckAvisoEmitirSat"
        Me.CheckAvisoEmitirSat.Size = New System.Drawing.Size(159, 17)
        Me.CheckAvisoEmitirSat.TabIndex = 39
        Me.CheckAvisoEmitirSat.Text = "Avisar para emissão de SAT"
        Me.CheckAvisoEmitirSat.UseVisualStyleBackColor = True
        '
        'CheckAvisarPedidoSemSAT
        '
        Me.CheckAvisarPedidoSemSAT.AutoSize = True
        Me.CheckAvisarPedidoSemSAT.Location = New System.Drawing.Point(11, 360)
        Me.CheckAvisarPedidoSemSAT.Name = "CheckAvisarPedidoSemSAT"
        Me.CheckAvisarPedidoSemSAT.Size = New System.Drawing.Size(141, 17)
        Me.CheckAvisarPedidoSemSAT.TabIndex = 40
        Me.CheckAvisarPedidoSemSAT.Text = "Avisar pedidos sem SAT"
        Me.CheckAvisarPedidoSemSAT.UseVisualStyleBackColor = True
        '
        'CheckNFCe
        '
        Me.CheckNFCe.AutoSize = True
        Me.CheckNFCe.Location = New System.Drawing.Point(11, 375)
        Me.CheckNFCe.Name = "CheckNFCe"
        Me.CheckNFCe.Size = New System.Drawing.Size(90, 17)
        Me.CheckNFCe.TabIndex = 41
        Me.CheckNFCe.Text = "Utilizar NFC-e"
        Me.CheckNFCe.UseVisualStyleBackColor = True
        '
        'CheckCalcularICMS
        '
        Me.CheckCalcularICMS.AutoSize = True
        Me.CheckCalcularICMS.Location = New System.Drawing.Point(15, 151)
        Me.CheckCalcularICMS.Name = "CheckCalcularICMS"
        Me.CheckCalcularICMS.Size = New System.Drawing.Size(93, 17)
        Me.CheckCalcularICMS.TabIndex = 42
        Me.CheckCalcularICMS.Text = "Calcular ICMS"
        Me.CheckCalcularICMS.UseVisualStyleBackColor = True
        '
        'CheckDescontoBIcms
        '
        Me.CheckDescontoBIcms.AutoSize = True
        Me.CheckDescontoBIcms.Location = New System.Drawing.Point(15, 168)
        Me.CheckDescontoBIcms.Name = "CheckDescontoBIcms"
        Me.CheckDescontoBIcms.Size = New System.Drawing.Size(180, 17)
        Me.CheckDescontoBIcms.TabIndex = 43
        Me.CheckDescontoBIcms.Text = "Retirar Desconto na Base ICMS "
        Me.CheckDescontoBIcms.UseVisualStyleBackColor = True
        '
        'CheckRetirarIcmsBPisCofins
        '
        Me.CheckRetirarIcmsBPisCofins.AutoSize = True
        Me.CheckRetirarIcmsBPisCofins.Location = New System.Drawing.Point(15, 186)
        Me.CheckRetirarIcmsBPisCofins.Name = "CheckRetirarIcmsBPisCofins"
        Me.CheckRetirarIcmsBPisCofins.Size = New System.Drawing.Size(188, 17)
        Me.CheckRetirarIcmsBPisCofins.TabIndex = 44
        Me.CheckRetirarIcmsBPisCofins.Text = "Retirar Icms na Base PIS/COFINS"
        Me.CheckRetirarIcmsBPisCofins.UseVisualStyleBackColor = True
        '
        'CheckSenhaFechamento
        '
        Me.CheckSenhaFechamento.AutoSize = True
        Me.CheckSenhaFechamento.Location = New System.Drawing.Point(15, 203)
        Me.CheckSenhaFechamento.Name = "CheckSenhaFechamento"
        Me.CheckSenhaFechamento.Size = New System.Drawing.Size(183, 17)
        Me.CheckSenhaFechamento.TabIndex = 45
        Me.CheckSenhaFechamento.Text = "Senha para fechamento de caixa"
        Me.CheckSenhaFechamento.UseVisualStyleBackColor = True
        '
        'CheckImprimirDanfe
        '
        Me.CheckImprimirDanfe.AutoSize = True
        Me.CheckImprimirDanfe.Location = New System.Drawing.Point(234, 406)
        Me.CheckImprimirDanfe.Name = "CheckImprimirDanfe"
        Me.CheckImprimirDanfe.Size = New System.Drawing.Size(93, 17)
        Me.CheckImprimirDanfe.TabIndex = 46
        Me.CheckImprimirDanfe.Text = "Imprimir Danfe"
        Me.CheckImprimirDanfe.UseVisualStyleBackColor = True
        '
        'CheckReforma
        '
        Me.CheckReforma.AutoSize = True
        Me.CheckReforma.Location = New System.Drawing.Point(11, 390)
        Me.CheckReforma.Name = "CheckReforma"
        Me.CheckReforma.Size = New System.Drawing.Size(113, 17)
        Me.CheckReforma.TabIndex = 47
        Me.CheckReforma.Text = "Reforma Tributária"
        Me.CheckReforma.UseVisualStyleBackColor = True
        '
        'CheckEstornoCaixa
        '
        Me.CheckEstornoCaixa.AutoSize = True
        Me.CheckEstornoCaixa.Location = New System.Drawing.Point(234, 429)
        Me.CheckEstornoCaixa.Name = "CheckEstornoCaixa"
        Me.CheckEstornoCaixa.Size = New System.Drawing.Size(133, 17)
        Me.CheckEstornoCaixa.TabIndex = 48
        Me.CheckEstornoCaixa.Text = "Gerar estorno no caixa"
        Me.CheckEstornoCaixa.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 413)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(101, 13)
        Me.Label7.TabIndex = 50
        Me.Label7.Text = "e-mail Contabilidade"
        '
        'txtEmailContabilidade
        '
        Me.txtEmailContabilidade.Location = New System.Drawing.Point(10, 429)
        Me.txtEmailContabilidade.Name = "txtEmailContabilidade"
        Me.txtEmailContabilidade.Size = New System.Drawing.Size(188, 20)
        Me.txtEmailContabilidade.TabIndex = 49
        '
        'CheckContingencia
        '
        Me.CheckContingencia.AutoSize = True
        Me.CheckContingencia.Location = New System.Drawing.Point(110, 375)
        Me.CheckContingencia.Name = "CheckContingencia"
        Me.CheckContingencia.Size = New System.Drawing.Size(88, 17)
        Me.CheckContingencia.TabIndex = 51
        Me.CheckContingencia.Text = "Contingência"
        Me.CheckContingencia.UseVisualStyleBackColor = True
        '
        'FrmConfigurarINI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(433, 554)
        Me.ControlBox = False
        Me.Controls.Add(Me.CheckContingencia)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtEmailContabilidade)
        Me.Controls.Add(Me.CheckEstornoCaixa)
        Me.Controls.Add(Me.CheckReforma)
        Me.Controls.Add(Me.CheckImprimirDanfe)
        Me.Controls.Add(Me.CheckSenhaFechamento)
        Me.Controls.Add(Me.CheckRetirarIcmsBPisCofins)
        Me.Controls.Add(Me.CheckDescontoBIcms)
        Me.Controls.Add(Me.CheckCalcularICMS)
        Me.Controls.Add(Me.CheckNFCe)
        Me.Controls.Add(Me.CheckAvisarPedidoSemSAT)
        Me.Controls.Add(Me.CheckAvisoEmitirSat)
        Me.Controls.Add(Me.CheckListarVendasOnLine)
        Me.Controls.Add(Me.CheckListarComissão)
        Me.Controls.Add(Me.CheckListarEquipamentos)
        Me.Controls.Add(Me.CheckSatPerguntarImprimir)
        Me.Controls.Add(Me.CheckUtilizarDescrição)
        Me.Controls.Add(Me.txtImpressorapadrao)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.CheckProdutosBloqueio)
        Me.Controls.Add(Me.CheckAtualizarEstoque)
        Me.Controls.Add(Me.CheckRetira)
        Me.Controls.Add(Me.CheckVerificarLimite)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtSenhaAdm)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtCSOSNPadrão)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtNCMpadrão)
        Me.Controls.Add(Me.CheckConsultarEstoque)
        Me.Controls.Add(Me.CheckQteInteiro)
        Me.Controls.Add(Me.CheckSangria2Via)
        Me.Controls.Add(Me.CheckPedirObs)
        Me.Controls.Add(Me.CheckPermitirExcluirPedidos)
        Me.Controls.Add(Me.CheckPagamentoPendente)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.FormaPagtoPadrão)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DataAtualizaçãoOFFLine)
        Me.Controls.Add(Me.CheckOffLine)
        Me.Controls.Add(Me.CheckPermitirExcluirItens)
        Me.Controls.Add(Me.CheckResponsavelPorReceber)
        Me.Controls.Add(Me.CheckPermitirQuantidade)
        Me.Controls.Add(Me.CheckBloquearPreços)
        Me.Controls.Add(Me.CheckBloquearQtde)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.CheckImprimirECFAcbr)
        Me.Controls.Add(Me.CheckListarInativos)
        Me.Controls.Add(Me.Button1)
        Me.MaximizeBox = False
        Me.Name = "FrmConfigurarINI"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configurar"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CheckListarInativos As System.Windows.Forms.CheckBox
    Friend WithEvents CheckImprimirECFAcbr As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents CheckBloquearPreços As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBloquearQtde As System.Windows.Forms.CheckBox
    Friend WithEvents CheckResponsavelPorReceber As System.Windows.Forms.CheckBox
    Friend WithEvents CheckPermitirQuantidade As System.Windows.Forms.CheckBox
    Friend WithEvents CheckPermitirExcluirItens As System.Windows.Forms.CheckBox
    Friend WithEvents CheckOffLine As System.Windows.Forms.CheckBox
    Friend WithEvents DataAtualizaçãoOFFLine As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FormaPagtoPadrão As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CheckPagamentoPendente As System.Windows.Forms.CheckBox
    Friend WithEvents CheckPermitirExcluirPedidos As System.Windows.Forms.CheckBox
    Friend WithEvents CheckPedirObs As System.Windows.Forms.CheckBox
    Friend WithEvents CheckSangria2Via As System.Windows.Forms.CheckBox
    Friend WithEvents CheckQteInteiro As System.Windows.Forms.CheckBox
    Friend WithEvents CheckConsultarEstoque As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtNCMpadrão As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtCSOSNPadrão As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtSenhaAdm As System.Windows.Forms.TextBox
    Friend WithEvents CheckVerificarLimite As System.Windows.Forms.CheckBox
    Friend WithEvents CheckRetira As System.Windows.Forms.CheckBox
    Friend WithEvents CheckAtualizarEstoque As System.Windows.Forms.CheckBox
    Friend WithEvents CheckProdutosBloqueio As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtImpressorapadrao As System.Windows.Forms.ComboBox
    Friend WithEvents CheckUtilizarDescrição As System.Windows.Forms.CheckBox
    Friend WithEvents CheckSatPerguntarImprimir As System.Windows.Forms.CheckBox
    Friend WithEvents CheckListarEquipamentos As System.Windows.Forms.CheckBox
    Friend WithEvents CheckListarComissão As System.Windows.Forms.CheckBox
    Friend WithEvents CheckListarVendasOnLine As System.Windows.Forms.CheckBox
    Friend WithEvents CheckAvisoEmitirSat As System.Windows.Forms.CheckBox
    Friend WithEvents CheckAvisarPedidoSemSAT As System.Windows.Forms.CheckBox
    Friend WithEvents CheckNFCe As System.Windows.Forms.CheckBox
    Friend WithEvents CheckCalcularICMS As System.Windows.Forms.CheckBox
    Friend WithEvents CheckDescontoBIcms As System.Windows.Forms.CheckBox
    Friend WithEvents CheckRetirarIcmsBPisCofins As System.Windows.Forms.CheckBox
    Friend WithEvents CheckSenhaFechamento As System.Windows.Forms.CheckBox
    Friend WithEvents CheckImprimirDanfe As System.Windows.Forms.CheckBox
    Friend WithEvents CheckReforma As System.Windows.Forms.CheckBox
    Friend WithEvents CheckEstornoCaixa As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtEmailContabilidade As System.Windows.Forms.TextBox
    Friend WithEvents CheckContingencia As System.Windows.Forms.CheckBox
End Class
End Namespace
