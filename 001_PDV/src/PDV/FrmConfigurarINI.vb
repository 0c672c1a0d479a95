Namespace Pdv
''' <summary>
''' Lets the operator view and change the program's INI settings. On load, each on/off key is read
''' through Fu_le_Meuini from the PDV or SAT section, and its checkbox is ticked only when the
''' value, trimmed and upper-cased, equals "S". Text keys fill their text boxes as stored. Saving
''' (Button1) writes every checkbox back as "S" or "N" and every text box trimmed through
''' EscreveIni, then closes the form, while Button2 closes without writing. Two settings,
''' contingency and use-description, are also copied into the shared Contingencia and
''' UtilizarDescrição values during save, so they change in memory as well as on disk.
''' </summary>
Public Class FrmConfigurarINI
    ''' <summary>
    ''' Closes without calling EscreveIni, so any changes made on the form since it loaded are
    ''' dropped and the INI file keeps its previous values.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' sair
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes every option unconditionally, one EscreveIni call per key, so each key listed here is
    ''' present in the file after a save. An unticked box writes "N" rather than removing the key.
    ''' Settings are stored one at a time with no rollback between them.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        '---------------------------------------------------
        'gravar no arquivo INI as configurações

        'contingência
        If CheckContingencia.Checked = True Then
            ' Flags are stored as the single letters "S" (on) and "N" (off). The load routine
            ' treats only "S", ignoring case and surrounding spaces, as on, so any other stored
            ' text reads back as off.
            EscreveIni("PDV", "Contingencia", "S")
            ' CStr(Now) formats the timestamp with the current culture's date and time settings,
            ' so the stored text follows the machine's regional format.
            EscreveIni("PDV", "HoraContingencia", CStr(Now))
            ' The shared Contingencia value is set here as well as in the file, so the mode
            ' changes in memory at once and not only in the INI.
            Contingencia = True
        Else
            EscreveIni("PDV", "Contingencia", "N")
            ' Turning contingency off writes an empty timestamp, so no start time remains in the
            ' file while the mode is off.
            EscreveIni("PDV", "HoraContingencia", "")
            Contingencia = False
        End If

        'Estorno Caixa
        If CheckEstornoCaixa.Checked = True Then
            ' Each flag block from here on follows the same pattern: ticked writes "S" and
            ' unticked writes "N" under the given section and key.
            EscreveIni("PDV", "EstornoCaixa", "S")
        Else
            EscreveIni("PDV", "EstornoCaixa", "N")
        End If

        'ReformaTributaria
        If CheckReforma.Checked = True Then
            EscreveIni("PDV", "ReformaTributaria", "S")
        Else
            EscreveIni("PDV", "ReformaTributaria", "N")
        End If

        'Imprimir Danfe
        If CheckImprimirDanfe.Checked = True Then
            EscreveIni("PDV", "ImprimirDanfe", "S")
        Else
            EscreveIni("PDV", "ImprimirDanfe", "N")
        End If

        'SenhaFechamentoCaixa
        If CheckSenhaFechamento.Checked = True Then
            EscreveIni("PDV", "SenhaFechamentoCaixa", "S")
        Else
            EscreveIni("PDV", "SenhaFechamentoCaixa", "N")
        End If

        'RetirarIcmsBasePisCofins
        If CheckRetirarIcmsBPisCofins.Checked = True Then
            EscreveIni("PDV", "RetirarIcmsBasePisCofins", "S")
        Else
            EscreveIni("PDV", "RetirarIcmsBasePisCofins", "N")
        End If

        'DescontoBaseICMS
        If CheckDescontoBIcms.Checked = True Then
            EscreveIni("PDV", "DescontoBaseICMS", "S")
        Else
            EscreveIni("PDV", "DescontoBaseICMS", "N")
        End If

        'CalcularICMS
        If CheckCalcularICMS.Checked = True Then
            EscreveIni("PDV", "CalcularICMS", "S")
        Else
            EscreveIni("PDV", "CalcularICMS", "N")
        End If

        'UtilizarNFCe
        If CheckNFCe.Checked = True Then
            EscreveIni("PDV", "UtilizarNFCe", "S")
        Else
            EscreveIni("PDV", "UtilizarNFCe", "N")
        End If

        'AvisarPedidoSemSat
        If CheckAvisarPedidoSemSAT.Checked = True Then
            EscreveIni("PDV", "AvisarPedidoSemSat", "S")
        Else
            EscreveIni("PDV", "AvisarPedidoSemSat", "N")
        End If

        'AvisarEmitirSat
        If CheckAvisoEmitirSat.Checked = True Then
            EscreveIni("PDV", "AvisarEmitirSat", "S")
        Else
            EscreveIni("PDV", "AvisarEmitirSat", "N")
        End If

        'ListarVendasOnLine
        If CheckListarVendasOnLine.Checked = True Then
            EscreveIni("PDV", "ListarVendasOnLine", "S")
        Else
            EscreveIni("PDV", "ListarVendasOnLine", "N")
        End If

        'ListarEquipamentos
        If CheckListarEquipamentos.Checked = True Then
            EscreveIni("PDV", "ListarEquipamentos", "S")
        Else
            EscreveIni("PDV", "ListarEquipamentos", "N")
        End If

        'ListarComissao
        If CheckListarComissão.Checked = True Then
            EscreveIni("PDV", "ListarComissao", "S")
        Else
            EscreveIni("PDV", "ListarComissao", "N")
        End If

        'email Contabilidade
        EscreveIni("PDV", "emailContabilidade", txtEmailContabilidade.Text.Trim)

        'senha adm
        EscreveIni("PDV", "SenhaMaster", txtSenhaAdm.Text.Trim)

        'NCM padrao
        EscreveIni("PDV", "NCMPadrao", txtNCMpadrão.Text.Trim)
        'CSOSN padrao
        EscreveIni("PDV", "CSOSNPadrao", txtCSOSNPadrão.Text.Trim)

        'Impressora padrão SAT
        EscreveIni("SAT", "ImpPadraoSAT", txtImpressorapadrao.Text.Trim)

        'Utilizar descrição no lugar do código
        If CheckUtilizarDescrição.Checked = True Then
            EscreveIni("PDV", "UtilizarDescricao", "S")
            ' Like Contingencia, this shared value is updated in memory alongside the file, while
            ' most other flags saved here change only in the INI.
            UtilizarDescrição = True
        Else
            EscreveIni("PDV", "UtilizarDescricao", "N")
            UtilizarDescrição = False
        End If

        ' perguntar antes de imprimir
        If CheckSatPerguntarImprimir.Checked = True Then
            ' This flag goes to the SAT section rather than PDV, as does the default SAT printer
            ' above. The load routine reads it from that same section, so both must stay in step
            ' if it moves.
            EscreveIni("SAT", "PerguntarParaImprimir", "S")
        Else
            EscreveIni("SAT", "PerguntarParaImprimir", "N")
        End If

        'checa se bloqueia produtos
        If CheckProdutosBloqueio.Checked = True Then
            EscreveIni("PDV", "ProdutosBloqueio", "S")
        Else
            EscreveIni("PDV", "ProdutosBloqueio", "N")
        End If

        'checa se atualiza estoque da sua loja
        If CheckAtualizarEstoque.Checked = True Then
            EscreveIni("PDV", "AtualizarEstoque", "S")
        Else
            EscreveIni("PDV", "AtualizarEstoque", "N")
        End If

        'checa se tem retira
        If CheckRetira.Checked = True Then
            EscreveIni("PDV", "GerarRetira", "S")
        Else
            EscreveIni("PDV", "GerarRetira", "N")
        End If

        'checa se permite verificar limite de crédito

        If CheckVerificarLimite.Checked = True Then
            EscreveIni("PDV", "VerificarLimiteCredito", "S")
        Else
            EscreveIni("PDV", "VerificarLimiteCredito", "N")
        End If

        'checa se tem consulta de estoque
        If CheckConsultarEstoque.Checked = True Then
            EscreveIni("PDV", "consultarEstoque", "S")
        Else
            EscreveIni("PDV", "consultarEstoque", "N")
        End If

        'checa se quantidade é inteiro
        If CheckQteInteiro.Checked = True Then
            EscreveIni("PDV", "quantidadeInteiro", "S")
        Else
            EscreveIni("PDV", "quantidadeInteiro", "N")
        End If

        'checa se pede observação
        If CheckPedirObs.Checked = True Then
            EscreveIni("PDV", "PedirObservacao", "S")
        Else
            EscreveIni("PDV", "PedirObservacao", "N")
        End If

        'checa se vai ter a segunda via de sangria
        If CheckSangria2Via.Checked = True Then
            EscreveIni("PDV", "Imprimir2ViaSangria", "S")
        Else
            EscreveIni("PDV", "Imprimir2ViaSangria", "N")
        End If

        'checa se vai bloquear preços
        If CheckBloquearPreços.Checked = True Then
            EscreveIni("PDV", "BloquearPrecos", "S")
        Else
            EscreveIni("PDV", "BloquearPrecos", "N")
        End If

        'checa se pode excluir pedidos
        If CheckPermitirExcluirPedidos.Checked = True Then
            EscreveIni("PDV", "PermitirExcluirPedidos", "S")
        Else
            EscreveIni("PDV", "PermitirExcluirPedidos", "N")
        End If

        'checa se verifica pagamento pendente
        If CheckPagamentoPendente.Checked = True Then
            EscreveIni("PDV", "verificarpagamentopendente", "S")
        Else
            EscreveIni("PDV", "verificarpagamentopendente", "N")
        End If

        'checa se bloqueia qtde
        If CheckBloquearQtde.Checked = True Then
            ' The key text here matches the one used in the load routine. Renaming a key in only
            ' one of the two routines would leave the other reading or writing a different entry.
            EscreveIni("PDV", "BloquearqUANTIDADE", "S")
        Else
            EscreveIni("PDV", "BloquearqUANTIDADE", "N")
        End If

        'checa se lista inativos
        If CheckListarInativos.Checked = True Then
            EscreveIni("PDV", "ListarInativos", "S")
        Else
            EscreveIni("PDV", "ListarInativos", "N")
        End If

        'checa se imprime na impressora ECF/Acbr
        If CheckImprimirECFAcbr.Checked = True Then
            EscreveIni("PDV", "imprimirecfacbr", "S")
        Else
            EscreveIni("PDV", "imprimirecfacbr", "N")
        End If

        'checa se permite digitar quantidade
        If CheckPermitirQuantidade.Checked = True Then
            EscreveIni("PDV", "PermitirDigitarQuantidade", "S")
        Else
            EscreveIni("PDV", "PermitirDigitarQuantidade", "N")
        End If

        'checa se permite responsavel por receber pedido

        If CheckResponsavelPorReceber.Checked = True Then
            EscreveIni("PDV", "ResponsavelRecebimento", "S")
        Else
            EscreveIni("PDV", "ResponsavelRecebimento", "N")
        End If

        'checa se pode excluir itens
        If CheckPermitirExcluirItens.Checked = True Then
            EscreveIni("PDV", "PermitirExcluirItens", "S")
        Else
            EscreveIni("PDV", "PermitirExcluirItens", "N")
        End If

        '------------------------------
        'gravar forma de pagamento padrao

        EscreveIni("pdv", "formapagamentopadrao", FormaPagtoPadrão.Text.Trim)

        '--------------------------------------
        'grava a data de atualização de produtos para OffLine
        If CheckOffLine.Checked = True Then
            ' The date is written only in this branch. When offline use is switched off, the
            ' previously saved DataOFFLine stays in the file untouched.
            EscreveIni("pdv", "UtilizarOFFLine", "S")
            ' CStr on the picker's date uses the current culture, which is also what CDate uses
            ' when the load routine parses it back. The round trip therefore holds as long as the
            ' regional settings are the same at save and load.
            EscreveIni("pdv", "DataOFFLine", CStr(DataAtualizaçãoOFFLine.Value))
        Else
            EscreveIni("pdv", "UtilizarOFFLine", "N")
        End If


        ' Reached only after every write. If any EscreveIni call throws, the form stays open and
        ' the keys written before the failure keep their new values.
        Me.Close()


    End Sub

    ''' <summary>
    ''' Mirrors the save routine by reading each flag key and mapping it to its checkbox, then the
    ''' text settings, then the printer list. Both branches of each If assign Checked, so a box's
    ''' design-time state never survives loading.
    ''' </summary>
    Private Sub FrmConfigurar_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '---------------------------------------------------
        'ler do arquivo INI as configurações

        'contingência
        If Fu_le_Meuini("PDV", "contingencia", 3).Trim.ToUpper = "S" Then
            CheckContingencia.Checked = True
        Else
            CheckContingencia.Checked = False
        End If

        'EstornoCaixa
        If Fu_le_Meuini("PDV", "EstornoCaixa", 3).Trim.ToUpper = "S" Then
            CheckEstornoCaixa.Checked = True
        Else
            CheckEstornoCaixa.Checked = False
        End If

        'ReformaTributaria
        If Fu_le_Meuini("PDV", "ReformaTributaria", 3).Trim.ToUpper = "S" Then
            CheckReforma.Checked = True
        Else
            CheckReforma.Checked = False
        End If

        'ImprimirDanfe
        If Fu_le_Meuini("PDV", "ImprimirDanfe", 3).Trim.ToUpper = "S" Then
            CheckImprimirDanfe.Checked = True
        Else
            CheckImprimirDanfe.Checked = False
        End If

        'SenhaFechamentoCaixa
        If Fu_le_Meuini("PDV", "SenhaFechamentoCaixa", 3).Trim.ToUpper = "S" Then
            CheckSenhaFechamento.Checked = True
        Else
            CheckSenhaFechamento.Checked = False
        End If

        'RetirarIcmsBasePisCofins
        If Fu_le_Meuini("PDV", "RetirarIcmsBasePisCofins", 3).Trim.ToUpper = "S" Then
            CheckRetirarIcmsBPisCofins.Checked = True
        Else
            CheckRetirarIcmsBPisCofins.Checked = False
        End If

        'DescontoBasePisCofins
        If Fu_le_Meuini("PDV", "DescontoBasePisCofins", 3).Trim.ToUpper = "S" Then
            CheckDescontoBIcms.Checked = True
        Else
            CheckDescontoBIcms.Checked = False
        End If

        'DescontoBaseICMS
        If Fu_le_Meuini("PDV", "DescontoBaseICMS", 3).Trim.ToUpper = "S" Then
            CheckDescontoBIcms.Checked = True
        Else
            CheckDescontoBIcms.Checked = False
        End If

        'CalcularICMS
        If Fu_le_Meuini("PDV", "CalcularICMS", 3).Trim.ToUpper = "S" Then
            CheckCalcularICMS.Checked = True
        Else
            CheckCalcularICMS.Checked = False
        End If

        'UtilizarNFCe
        If Fu_le_Meuini("PDV", "UtilizarNFCe", 3).Trim.ToUpper = "S" Then
            CheckNFCe.Checked = True
        Else
            CheckNFCe.Checked = False
        End If

        'AvisarPedidoSemSat
        If Fu_le_Meuini("PDV", "AvisarPedidoSemSAT", 3).Trim.ToUpper = "S" Then
            CheckAvisarPedidoSemSAT.Checked = True
        Else
            CheckAvisarPedidoSemSAT.Checked = False
        End If

        'AvisarEmitirSat
        If Fu_le_Meuini("PDV", "AvisarEmitirSat", 3).Trim.ToUpper = "S" Then
            CheckAvisoEmitirSat.Checked = True
        Else
            CheckAvisoEmitirSat.Checked = False
        End If

        'ListarVendasOnLine
        If Fu_le_Meuini("PDV", "ListarVendasOnLIne", 3).Trim.ToUpper = "S" Then
            CheckListarVendasOnLine.Checked = True
        Else
            CheckListarVendasOnLine.Checked = False
        End If

        'ListarEquipamentos
        If Fu_le_Meuini("PDV", "ListarEquipamentos", 3).Trim.ToUpper = "S" Then
            CheckListarEquipamentos.Checked = True
        Else
            CheckListarEquipamentos.Checked = False
        End If

        'ListarComissao
        If Fu_le_Meuini("PDV", "ListarComissao", 3).Trim.ToUpper = "S" Then
            CheckListarComissão.Checked = True
        Else
            CheckListarComissão.Checked = False
        End If
        ' perguntar antes de imprimir
        If Fu_le_Meuini("SAT", "PerguntarParaImprimir", 3).Trim.ToUpper = "S" Then
            CheckSatPerguntarImprimir.Checked = True
        Else
            CheckSatPerguntarImprimir.Checked = False
        End If

        'checa se utiliza descrição no lugar do código

        If Fu_le_Meuini("PDV", "UtilizarDescricao", 3).Trim.ToUpper = "S" Then
            CheckUtilizarDescrição.Checked = True
        Else
            CheckUtilizarDescrição.Checked = False
        End If

        'checa se bloqueia produtos
        If Fu_le_Meuini("PDV", "ProdutosBloqueio", 3).Trim.ToUpper = "S" Then
            CheckProdutosBloqueio.Checked = True
        Else
            CheckProdutosBloqueio.Checked = False
        End If

        'checa se atualiza estoque da sua loja
        If Fu_le_Meuini("PDV", "AtualizarEstoque", 3).Trim.ToUpper = "S" Then
            CheckAtualizarEstoque.Checked = True
        Else
            CheckAtualizarEstoque.Checked = False
        End If

        'checa se tem retira
        If Fu_le_Meuini("PDV", "GerarRetira", 3).Trim.ToUpper = "S" Then
            CheckRetira.Checked = True
        Else
            CheckRetira.Checked = False
        End If

        'checa se permite verificar limite de crédito
        If Fu_le_Meuini("PDV", "VerificarLimiteCredito", 3).Trim.ToUpper = "S" Then
            CheckVerificarLimite.Checked = True
        Else
            CheckVerificarLimite.Checked = False
        End If

        'checa se tem consulta de estoque
        If Fu_le_Meuini("PDV", "ConsultarEstoque", 3).Trim.ToUpper = "S" Then
            CheckConsultarEstoque.Checked = True
        Else
            CheckConsultarEstoque.Checked = False
        End If

        'checa se quantidade é inteiro
        If Fu_le_Meuini("PDV", "QuantidadeInteiro", 3).Trim.ToUpper = "S" Then
            CheckQteInteiro.Checked = True
        Else
            CheckQteInteiro.Checked = False
        End If

        'checa se imprime a segunda via de sangria
        If Fu_le_Meuini("PDV", "Imprimir2ViaSangria", 3).Trim.ToUpper = "S" Then
            CheckSangria2Via.Checked = True
        Else
            CheckSangria2Via.Checked = False
        End If

        'checa se pergunta por observação
        If Fu_le_Meuini("PDV", "PedirObservacao", 3).Trim.ToUpper = "S" Then
            CheckPedirObs.Checked = True
        Else
            CheckPedirObs.Checked = False
        End If

        'checa se tem bloqueio de preços
        If Fu_le_Meuini("PDV", "BloquearPrecos", 3).Trim.ToUpper = "S" Then
            CheckBloquearPreços.Checked = True
        Else
            CheckBloquearPreços.Checked = False
        End If

        'checa se pode excluir pedidos

        If Fu_le_Meuini("PDV", "PermitirExcluirPedidos", 3).Trim.ToUpper = "S" Then
            CheckPermitirExcluirPedidos.Checked = True
        Else
            CheckPermitirExcluirPedidos.Checked = False
        End If

        'checa se verifica pagamento pendente
        If Fu_le_Meuini("PDV", "verificarpagamentopendente", 3).Trim.ToUpper = "S" Then
            CheckPagamentoPendente.Checked = True
        Else
            CheckPagamentoPendente.Checked = False
        End If

        'checa bloqueio de qtde
        If Fu_le_Meuini("PDV", "BloquearqUANTIDADE", 3).Trim.ToUpper = "S" Then
            CheckBloquearQtde.Checked = True
        Else
            CheckBloquearQtde.Checked = False
        End If

        'checa se lista inativos
        If Fu_le_Meuini("PDV", "ListarInativos", 3).Trim.ToUpper = "S" Then
            CheckListarInativos.Checked = True
        Else
            CheckListarInativos.Checked = False
        End If

        'checa se imprime na impressora ECF/Acbr
        If Fu_le_Meuini("PDV", "imprimirecfacbr", 3).Trim.ToUpper = "S" Then
            CheckImprimirECFAcbr.Checked = True
        Else
            CheckImprimirECFAcbr.Checked = False
        End If

        'checa se permite digitar quantidade
        If Fu_le_Meuini("PDV", "PermitirDigitarQuantidade", 3).Trim.ToUpper = "S" Then
            CheckPermitirQuantidade.Checked = True
        Else
            CheckPermitirQuantidade.Checked = False
        End If

        'checa se solicita responsável por receber pedido

        If Fu_le_Meuini("PDV", "ResponsavelRecebimento", 3).Trim.ToUpper = "S" Then
            CheckResponsavelPorReceber.Checked = True
        Else
            CheckResponsavelPorReceber.Checked = False
        End If

        'checa se pode excluir itens
        If Fu_le_Meuini("PDV", "PermitirExcluirItens", 3).Trim.ToUpper = "S" Then
            CheckPermitirExcluirItens.Checked = True
        Else
            CheckPermitirExcluirItens.Checked = False
        End If

        'recuperar dados  de produtos off-line
        If Fu_le_Meuini("PDV", "UtilizarOFFLine", 3).Trim.ToUpper = "S" Then
            CheckOffLine.Checked = True
            DataAtualizaçãoOFFLine.Enabled = True

            ' An empty value skips the parse, leaving the picker at whatever value it already
            ' holds.
            If Fu_le_Meuini("pdv", "DataOFFLine", 12).Trim <> "" Then
                ' IsDate guards CDate, which throws on text it cannot parse. A stored value that
                ' does not parse under the current culture is ignored, and the picker keeps its
                ' current value.
                If IsDate(Fu_le_Meuini("pdv", "DataOFFLine", 12).Trim) = True Then
                    ' CDate parses with the current culture, matching how the save routine
                    ' formatted the value with CStr.
                    DataAtualizaçãoOFFLine.Value = CDate(Fu_le_Meuini("pdv", "DataOFFLine", 12).Trim)
                End If
            End If
        Else
            CheckOffLine.Checked = False
            DataAtualizaçãoOFFLine.Enabled = True
        End If

        ' recupera email contador
        txtEmailContabilidade.Text = Fu_le_Meuini("pdv", "emailContabilidade", 300)

        ' recupera impressora padrão SAT
        txtImpressorapadrao.Text = Fu_le_Meuini("SAT", "ImpPadraoSAT", 100)

        ' recupera no arquivo .ini a forma de pagamento padrão
        FormaPagtoPadrão.Text = Fu_le_Meuini("pdv", "formapagamentopadrao", 100)
        '-----------------------------
        'dados NCM e CSOSN
        txtNCMpadrão.Text = Fu_le_Meuini("pdv", "NCMPadrao", 20)
        ' Text settings are loaded without trimming, but the save routine trims each one. Any
        ' surrounding spaces stored in the file therefore disappear the first time the form is
        ' saved.
        txtCSOSNPadrão.Text = Fu_le_Meuini("pdv", "CSOSNPadrao", 20)

        'senha adm
        txtSenhaAdm.Text = Fu_le_Meuini("pdv", "SenhaMaster", 50)

        'popular impressoras disponíveis
        Dim Xim As New cPrintManagement_SAT2
        ' A new printer-management instance is created for this load, and its printer-list routine
        ' runs after all INI values have been placed on the form.
        Xim.ObtemListaDeImpressoras()

    End Sub

    Private Sub CheckDescontoBPisCofins_CheckedChanged(sender As Object, e As EventArgs) Handles CheckDescontoBIcms.CheckedChanged

    End Sub

End Class
End Namespace
