' Handles the Enter key in the product-code box of the main point-of-sale form, which works as a
' command line. An empty entry finalizes the sale on a CAIXA terminal (vendor prompt, header and
' item rewrite, then either client-balance payment or the payment dialogs) or closes the current
' comanda on other terminals. A four-digit number opens a comanda, a comma or small number sets
' the quantity for the next item, and other text is resolved to a product that is priced and
' inserted into the order. The fields qtde, Itens and lançamento carry state between keystrokes,
' so a quantity typed in one entry applies to the product typed in the next.
Imports Pdv.Model
Namespace Pdv
Partial Public Class FrmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Business-layer object behind every product lookup (shortcut, barcode, description,
    ''' reference, code); each result lands in Produtos, whose image, description and price are read
    ''' after a successful lookup.
    ''' </summary>
    Private Oprodutos As BLL.Produtos
    Private Produtos As Model.Produtos
    ''' <summary>
    ''' Queries the items of a comanda; ListaDePedidos receives the result and is Nothing when the
    ''' comanda has no items, which the handler treats as an empty or new comanda.
    ''' </summary>
    Private OListaDePedidos As BLL.Pedidos
    Private ListaDePedidos As List(Of Pedidos)
    Public cliente As Model.Clientes
    ''' <summary>
    ''' Separate business object used only to ask for the next comanda number when comandas are not
    ''' in use.
    ''' </summary>
    Private OListaDePedidosSemComanda As BLL.Pedidos
    Private ListaDePedidosSemComanda As List(Of Pedidos)
    ''' <summary>
    ''' Quantity for the next product: set by a comma or numeric entry, multiplied into UltimoValor
    ''' and added to Itens when a product is inserted, then reset to 1.
    ''' </summary>
    Dim qtde As Decimal
    Dim valorUnitário As Decimal
    Dim espaço As Integer
    ''' <summary>
    ''' Running sum of inserted quantities shown in Label1, e.g. quantities 3 then 1 give "4 Itens".
    ''' </summary>
    Private Itens As Integer
    ''' <summary>
    ''' Counts product entries and the DV, DT and DC commands; while it is 0 and there is no order
    ''' number, inserting a product calls VerificarUltimoPedido first.
    ''' </summary>
    Private lançamento As Integer

    Private Sub TxtCódigoProduto_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtCódigoProduto.KeyDown
        ' Only Enter is acted on; every other key is left to the text box.
        If e.KeyCode = Keys.Enter Then
            ' An empty entry is the close command; its meaning depends on the terminal type.
            If Trim(TxtCódigoProduto.Text) = "" Then
                If TipoTerminal = "CAIXA" Then
                    ' An empty grid means nothing has been sold yet, so there is nothing to
                    ' finalize.
                    If DataGridViewItens.Rows.Count = 0 Then
                        MsgBox("Informar venda.", vbInformation)
                        Exit Sub
                    End If
                    If MsgBox("Deseja Finalizar o pedido ?", vbQuestion + vbYesNo) = vbNo Then
                        Exit Sub
                    End If
                    ' ws_tela is set before the vendor dialog and tested again before
                    ' RegravarHeader, so the header is rewritten only while it still holds
                    ' "Pedido"; it is cleared once the items are rewritten.
                    ws_tela = "Pedido"
                    ' When this setting is "S" a vendor is required: CodVendedor is reset to 0
                    ' first, so closing the dialog without a choice leaves 0 and stops the
                    ' finalization before anything is rewritten.
                    If Fu_le_Meuini("PDV", "ResponsavelPedido", 3).Trim.ToUpper = "S" Then
                        CodVendedor = 0
                        FrmVendedor.Text = "Nome da Vendedora: "
                        FrmVendedor.ShowDialog()
                        If CodVendedor = 0 Then
                            Exit Sub
                        End If
                    End If
                    Cursor = Cursors.WaitCursor
                    If ws_tela = "Pedido" Then
                        RegravarHeader()
                    End If
                    RegravarItensVendedor()
                    ws_tela = ""
                    ' In cantina mode with an identified client, the sale is paid from the
                    ' client's balance instead of the payment screens.
                    If Cantina = True AndAlso ws_codcli > 0 Then

                        ' Only a total strictly above the balance is refused, e.g. total 25,00
                        ' with balance 20,00; a total of 20,00 with balance 20,00 is paid from the
                        ' balance. A refusal needs two confirmations before a retira is generated,
                        ' and answering No to the first question leaves the order open.
                        If TotalDoPedido > Saldo Then
                            Cursor = Cursors.Default
                            MsgBox("Atenção! Saldo do cliente: " + FormatNumber(Saldo, 2) + " não é suficiente para esta compra.", vbCritical)
                            log(String.Format(Now & " - PDV - Cliente: " & ws_codcli & " não possui saldo."), App_Path() & "LOGPDV.dat")
                            If MsgBox("Deseja criar retira para esta venda?", vbYesNo + vbInformation) = vbYes Then
                                If MsgBox("Atenção!! Cliente não possui saldo para esta venda, confirma gera retira ?", vbYesNo + vbInformation) = vbYes Then
                                    'Receber via Cliente
                                    log(String.Format(Now & " - PDV - Cliente: " & ws_codcli & " sem saldo, gerando retira."), App_Path() & "LOGPDV.dat")
                                    Receber_Retira()
                                    Exit Sub
                                Else
                                    Exit Sub
                                End If
                            End If
                        Else
                            Cursor = Cursors.WaitCursor
                            Receber_Pedido_Saldo()
                            Cursor = Cursors.Default
                            Exit Sub
                        End If
                    Else
                        ' Without balance payment the payment screens are prepared: Button1 is
                        ' enabled and Button4 disabled, and Button2 is disabled only when any of
                        ' the SAT, ECFAtivo or imprimirecfacbr settings is "S".
                        Cursor = Cursors.Default
                        FrmRecebimento.Button1.Enabled = True

                        If Trim(Fu_le_Meuini("Sistema", "SAT", 3)) = "S" Or Trim(Fu_le_Meuini("PDV", "ECFAtivo", 3)) = "S" Or Trim(Fu_le_Meuini("PDV", "imprimirecfacbr", 3)) = "S" Then
                            FrmRecebimento.Button2.Enabled = False
                        End If

                        FrmRecebimento.Button4.Enabled = False
                        FrmRecebimento.TxtTotal.Text = TxtTotalPedido.Text
                        FrmRecebimento.TxtDinheiro.Text = "0,00"
                        log(String.Format(Now & " - PDV - Abrindo tela de recebimentos."), App_Path() & "LOGPDV.dat")

                        ' FrmTelaReceber opens modally with the purchase and received values both
                        ' set to the order total and "Dinheiro" preselected, so an exact cash
                        ' payment needs no typing.
                        FrmTelaReceber.txtValorCompra.Text = TxtTotalPedido.Text
                        FrmTelaReceber.txtValorRecebto.Text = TxtTotalPedido.Text
                        FrmTelaReceber.ComboTipoRecebto.Focus()
                        FrmTelaReceber.ComboTipoRecebto.Text = "Dinheiro"
                        FrmTelaReceber.ShowDialog()
                        FrmTelaReceber.ComboTipoRecebto.Focus()

                        Exit Sub
                    End If
                Else
                    ' On other terminals an empty entry closes the current comanda; a comanda with
                    ' no items just resets the screen and frees the terminal.
                    ListaDePedidos = OListaDePedidos.ConsultarComandaItens(NúmeroComanda)
                    If ListaDePedidos Is Nothing Then
                        Call LimparTelaItens()
                        NúmeroDoPedido = 0
                        NúmeroComanda = ""
                        TxtDescrição.Text = "Terminal Livre"
                        txtComanda.Text = ""
                        ListaDeComandas.Clear()
                        Exit Sub
                    End If
                    'Confirmar Venda
                    If ListaDePedidos.Count > 1 Then
                        If MsgBox("Deseja finalizar o pedido ?", vbQuestion + vbYesNo) = vbNo Then
                            Exit Sub
                        Else
                            Call GravarHeaderDoPedido(NúmeroDoPedido)
                        End If
                    End If
                    'Fim
                    If UtilizarComanda = False Then
                        FrmNúmeroComanda.TxtComandaGerada.Text = NúmeroComanda
                        FrmNúmeroComanda.ShowDialog()
                    End If
                    ' Clearing the order number, comanda and ListaDeComandas leaves the terminal
                    ' free for the next comanda.
                    Call LimparTelaItens()
                    NúmeroDoPedido = 0
                    NúmeroComanda = ""
                    TxtDescrição.Text = "Terminal Livre"
                    txtComanda.Text = ""
                    ListaDeComandas.Clear()
                    ListaDeComandas.Clear()
                    Exit Sub
                End If
            Else

                ' A four-character numeric entry is read as a comanda number, unless it holds a
                ' comma, in which case (with a comma decimal separator) it is a fractional
                ' quantity such as "12,5".
                If TxtCódigoProduto.Text.Trim.Length = 4 And IsNumeric(TxtCódigoProduto.Text) Then
                    If TxtCódigoProduto.Text.Contains(",") Then
                        ' Setting quantidadeinteiro to "S" forbids fractional quantities, so any
                        ' entry with a comma is rejected.
                        If Fu_le_Meuini("PDV", "quantidadeinteiro", 3).Trim.ToUpper = "S" Then
                            MsgBox("Quantidade inválida, verificar configuração.", vbCritical)
                            TxtCódigoProduto.Text = ""
                            TxtCódigoProduto.Focus()
                            Exit Sub
                        End If
                        qtde = TxtCódigoProduto.Text
                        TxtCódigoProduto.Text = ""
                        TxtCódigoProduto.Focus()
                        Exit Sub
                    End If

                    If UtilizarComanda = False Then
                        MsgBox("Comanda não permitida, verificar configuração.", vbCritical)
                        TxtCódigoProduto.Text = ""
                        TxtCódigoProduto.Focus()
                        Exit Sub
                    End If

                    ' The comanda number is kept before the terminal-type branch because both
                    ' VerificarComanda and the lookup below use it.
                    NúmeroComanda = TxtCódigoProduto.Text.Trim

                    'Usar como padrão restaurante
                    If TipoTerminal = "CAIXA" Then
                        If UtilizarComanda = False Then
                            MsgBox("Comanda não permitida, verificar configuração.", vbCritical)
                            TxtCódigoProduto.Text = ""
                            TxtCódigoProduto.Focus()
                            Exit Sub
                        End If
                        Call VerificarComanda()
                        Exit Sub
                    Else
                        ' A non-CAIXA terminal holds one comanda at a time; a non-empty
                        ' ListaDeComandas means one is already open, and its first entry is shown.
                        If ListaDeComandas.Count > 0 Then
                            MsgBox("Atenção! Comanda em uso: " + ListaDeComandas.Item(0), vbExclamation)
                            TxtCódigoProduto.Text = ""
                            TxtCódigoProduto.Focus()
                            Exit Sub
                        End If
                    End If

                    ' An existing comanda with items is loaded and takes its order number from the
                    ' first item; a new one is registered in ListaDeComandas with order number 0,
                    ' so the first product starts a new order.
                    ListaDePedidos = OListaDePedidos.ConsultarComandaItens(NúmeroComanda)

                    If Not ListaDePedidos Is Nothing Then
                        Call VerificarComanda()
                        NúmeroDoPedido = ListaDePedidos.Item(0).número
                    Else
                        ListaDeComandas.Add(NúmeroComanda)
                        NúmeroDoPedido = 0
                    End If
                    txtComanda.Text = NúmeroComanda
                    TxtCódigoProduto.Text = ""
                    TxtCódigoProduto.Focus()
                    Exit Sub
                Else
                    ' Outside the four-character case, a comma still marks the entry as a quantity
                    ' for the next product.
                    If TxtCódigoProduto.Text.Contains(",") Then
                        If Fu_le_Meuini("PDV", "quantidadeinteiro", 3).Trim.ToUpper = "S" Then
                            MsgBox("Quantidade inválida, verificar configuração.", vbCritical)
                            TxtCódigoProduto.Text = ""
                            TxtCódigoProduto.Focus()
                            Exit Sub
                        End If
                        qtde = TxtCódigoProduto.Text
                        TxtCódigoProduto.Text = ""
                        TxtCódigoProduto.Focus()
                        Exit Sub
                    End If

                    'Adicionando pedido sem comanda
                    If Val(NúmeroComanda) = 0 Then
                        If UtilizarComanda Then
                            MsgBox("Informar número da comanda.", vbCritical)
                            TxtCódigoProduto.Text = ""
                            TxtCódigoProduto.Focus()
                            Exit Sub
                        Else
                            ListaDePedidosSemComanda = OListaDePedidosSemComanda.ConsultarPróximaComanda("0")
                            If ListaDePedidosSemComanda Is Nothing Then
                                PróximaComanda = PróximaComanda + 1
                                NúmeroComanda = Format(PróximaComanda, "0000")
                            End If


                        End If
                    End If

                    ' The codes DP, DV, DT and DC are looked up as product shortcuts; when one is
                    ' registered, the matching calculation routine runs instead of inserting an
                    ' item, and when none is found the failure sound and message appear.
                    If TxtCódigoProduto.Text.ToUpper.Trim = "DP" Then
                        Produtos = Oprodutos.ConsultarProdutoPoratalho(Trim(TxtCódigoProduto.Text))
                        If Produtos Is Nothing Then
                            TxtDescrição1.Text = "*** Produto Não Encontrado ***"
                            TxtCódigoProduto.Text = ""
                            Dim Beep2 As New System.Media.SoundPlayer
                            Beep2.SoundLocation = App_Path() & "\falha.wav"
                            Beep2.Play()
                            MsgBox("Produto Não Cadastrado", vbCritical)
                            TxtCódigoProduto.Focus()
                        Else
                            Call CalcularDescontoP()
                            TxtCódigoProduto.Focus()
                        End If
                        Exit Sub
                    End If
                    If TxtCódigoProduto.Text.ToUpper.Trim = "DV" Then
                        Produtos = Oprodutos.ConsultarProdutoPoratalho(Trim(TxtCódigoProduto.Text))
                        If Produtos Is Nothing Then
                            TxtDescrição1.Text = "*** Produto Não Encontrado ***"
                            TxtCódigoProduto.Text = ""
                            Dim Beep2 As New System.Media.SoundPlayer
                            Beep2.SoundLocation = App_Path() & "\falha.wav"
                            Beep2.Play()
                            MsgBox("Produto Não Cadastrado", vbCritical)
                            TxtCódigoProduto.Focus()
                        Else
                            ' DV, DT and DC count as entries in lançamento, while DP does not.
                            lançamento += 1
                            Call CalcularDescontoV()
                            TxtCódigoProduto.Focus()
                        End If
                        Exit Sub
                    End If

                    If TxtCódigoProduto.Text.ToUpper.Trim = "DT" Then
                        Produtos = Oprodutos.ConsultarProdutoPoratalho(Trim(TxtCódigoProduto.Text))
                        If Produtos Is Nothing Then
                            TxtDescrição1.Text = "*** Produto Não Encontrado ***"
                            TxtCódigoProduto.Text = ""
                            Dim Beep2 As New System.Media.SoundPlayer
                            Beep2.SoundLocation = App_Path() & "\falha.wav"
                            Beep2.Play()
                            MsgBox("Produto Não Cadastrado", vbCritical)
                            TxtCódigoProduto.Focus()
                        Else
                            lançamento += 1
                            Call CalcularDescontoPTotal()
                            TxtCódigoProduto.Focus()
                        End If
                        Exit Sub
                    End If

                    If TxtCódigoProduto.Text.ToUpper.Trim = "DC" Then
                        Produtos = Oprodutos.ConsultarProdutoPoratalho(Trim(TxtCódigoProduto.Text))
                        If Produtos Is Nothing Then
                            TxtDescrição1.Text = "*** Produto Não Encontrado ***"
                            TxtCódigoProduto.Text = ""
                            Dim Beep2 As New System.Media.SoundPlayer
                            Beep2.SoundLocation = App_Path() & "\falha.wav"
                            Beep2.Play()
                            MsgBox("Produto Não Cadastrado", vbCritical)
                            TxtCódigoProduto.Focus()
                        Else
                            lançamento += 1
                            Call CalcularDescontoVrTotal()
                            TxtCódigoProduto.Focus()
                        End If
                        Exit Sub
                    End If

                    ' With description search on, any numeric entry, whatever its length, becomes
                    ' the quantity when PermitirDigitarQuantidade is "S", with confirmation above
                    ' 1000. Otherwise only a negative number such as "-1" is taken as a quantity,
                    ' and positive numbers go on to the product lookup.
                    If IsNumeric(TxtCódigoProduto.Text) And UtilizarDescrição = True Then
                        If Fu_le_Meuini("pdv", "PermitirDigitarQuantidade", 3).Trim.ToUpper = "S" Then
                            If TxtCódigoProduto.Text > 1000 Then
                                If MsgBox("Atenção! Confirma quantidade " + TxtCódigoProduto.Text + " ?", vbQuestion + vbYesNo) = vbNo Then
                                    Exit Sub
                                End If
                            End If
                            qtde = TxtCódigoProduto.Text
                            TxtCódigoProduto.Text = ""
                            Exit Sub
                        Else
                            If TxtCódigoProduto.Text < 0 Then
                                qtde = TxtCódigoProduto.Text
                                TxtCódigoProduto.Text = ""
                                Exit Sub
                            End If
                        End If
                    End If

                    ' With description search off, only numeric entries shorter than four
                    ' characters can be quantities, so longer numeric codes always reach the
                    ' product lookup.
                    If IsNumeric(TxtCódigoProduto.Text) And UtilizarDescrição = False And TxtCódigoProduto.TextLength < 4 Then
                        If Fu_le_Meuini("pdv", "PermitirDigitarQuantidade", 3).Trim.ToUpper = "S" Then
                            If TxtCódigoProduto.Text > 1000 Then
                                If MsgBox("Atenção! Confirma quantidade " + TxtCódigoProduto.Text + " ?", vbQuestion + vbYesNo) = vbNo Then
                                    Exit Sub
                                End If
                            End If
                            qtde = TxtCódigoProduto.Text
                            TxtCódigoProduto.Text = ""
                            Exit Sub
                        Else
                            If TxtCódigoProduto.Text < 0 Then
                                qtde = TxtCódigoProduto.Text
                                TxtCódigoProduto.Text = ""
                                Exit Sub
                            End If
                        End If
                    End If
                    ' The lookup is chosen by length: up to 2 characters by shortcut, exactly 13
                    ' by barcode, more than 5 by description when UtilizarDescricao is "S" or else
                    ' by reference with a barcode fallback, and any other length by code.
                    If Len(TxtCódigoProduto.Text) <= 2 Then 'Procura por codigo de 2 digitos
                        Produtos = Oprodutos.ConsultarProdutoPoratalho(Trim(TxtCódigoProduto.Text))
                        If Produtos Is Nothing Then
                            TxtDescrição1.Text = "*** Produto Não Encontrado ***"
                            TxtCódigoProduto.Text = ""
                            Dim Beep2 As New System.Media.SoundPlayer
                            Beep2.SoundLocation = App_Path() & "\falha.wav"
                            Beep2.Play()
                            MsgBox("Produto Não Cadastrado", vbCritical)
                            TxtCódigoProduto.Focus()
                            Exit Sub
                        End If
                    ElseIf TxtCódigoProduto.Text.Length = 13 Then 'Procura por codigo de barras
                        Produtos = Oprodutos.ConsultarProdutoPorCódigoBarras(Trim(TxtCódigoProduto.Text))
                        If Produtos Is Nothing Then
                            TxtDescrição1.Text = "*** Produto Não Encontrado ***"
                            TxtCódigoProduto.Text = ""
                            Dim Beep2 As New System.Media.SoundPlayer
                            Beep2.SoundLocation = App_Path() & "\falha.wav"
                            Beep2.Play()
                            MsgBox("Produto Não Cadastrado", vbCritical)
                            TxtCódigoProduto.Focus()
                            Exit Sub
                        ElseIf Produtos.estoque_ativo = False Then
                            If Fu_le_Meuini("PDV", "ListarInativos", 3).Trim.ToUpper = "N" Then
                                MsgBox("Atenção! Produto inativo.", vbCritical)
                                TxtCódigoProduto.Text = ""
                                Exit Sub
                            End If
                        End If
                    ElseIf Len(TxtCódigoProduto.Text) > 5 And Fu_le_Meuini("PDV", "UtilizarDescricao", 3).Trim.ToUpper = "S" Then 'Procura por descrição
                        Produtos = Oprodutos.ConsultarProdutoPorDescrição(Trim(TxtCódigoProduto.Text))
                        If Produtos Is Nothing Then
                            TxtDescrição1.Text = "*** Produto Não Encontrado ***"
                            TxtCódigoProduto.Text = ""
                            MsgBox("Produto Não Cadastrado", vbCritical)
                            TxtCódigoProduto.Focus()
                            Exit Sub
                        End If
                    ElseIf Len(TxtCódigoProduto.Text) > 5 Then 'Procura por código
                        Produtos = Oprodutos.ConsultarProdutoPorReferência(Trim(TxtCódigoProduto.Text))
                        If Produtos Is Nothing Then 'codigo refencia nao encontrado procurar codigo de barras
                            Produtos = Oprodutos.ConsultarProdutoPorCódigoBarras(Trim(TxtCódigoProduto.Text))
                            If Produtos Is Nothing Then
                                TxtDescrição1.Text = "*** Produto Não Encontrado ***"
                                TxtCódigoProduto.Text = ""
                                MsgBox("Produto Não Cadastrado", vbCritical)
                                TxtCódigoProduto.Focus()
                                Exit Sub
                            ElseIf Produtos.estoque_ativo = False Then
                                If Fu_le_Meuini("PDV", "ListarInativos", 3).Trim.ToUpper = "N" Then
                                    MsgBox("Atenção! Produto inativo.", vbCritical)
                                    TxtCódigoProduto.Text = ""
                                    Exit Sub
                                End If
                            End If
                        End If
                    Else
                        Produtos = Oprodutos.ConsultarProdutoPorCódigo(Trim(Me.TxtCódigoProduto.Text))
                        If Produtos Is Nothing Then
                            TxtDescrição1.Text = "*** Produto Não Encontrado ***"
                            TxtCódigoProduto.Text = ""
                            MsgBox("Produto Não Cadastrado", vbCritical)
                            TxtCódigoProduto.Focus()
                            Exit Sub
                        ElseIf Produtos.estoque_ativo = False Then
                            If Fu_le_Meuini("PDV", "ListarInativos", 3).Trim.ToUpper = "N" Then
                                MsgBox("Atenção! Produto inativo.", vbCritical)
                                TxtCódigoProduto.Text = ""
                                Exit Sub
                            End If
                        End If
                    End If

                    ' The product picture from the imagens folder under PastaSistema is shown if
                    ' present, otherwise logoempresa.jpg, otherwise nothing. The previous image is
                    ' disposed only when it was replaced, so an image still on display is never
                    ' disposed.
                    Dim imagemAnterior As Image = PictureBox1.Image
                    If System.IO.File.Exists(PastaSistema + "imagens\" + Produtos.estoque_figura) Then
                        If Dir(PastaSistema + "imagens\" + Produtos.estoque_figura, FileAttribute.Normal) <> "" Then
                            ' The file is read whole into memory, so it is not held open (read this way, it also takes the Windows path under Mono).
                            PictureBox1.Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(PastaSistema + "imagens\" + Produtos.estoque_figura)))
                        End If
                    Else
                        If Dir(PastaSistema + "imagens\logoempresa.jpg", FileAttribute.Normal) <> "" Then
                            PictureBox1.Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(PastaSistema + "imagens\logoempresa.jpg")))
                        Else
                            PictureBox1.Image = Nothing
                        End If
                    End If
                    If imagemAnterior IsNot Nothing AndAlso PictureBox1.Image IsNot imagemAnterior Then
                        imagemAnterior.Dispose()
                    End If

                    ' The first product of a new order triggers VerificarUltimoPedido before
                    ' anything is inserted.
                    If lançamento = 0 And NúmeroDoPedido = 0 Then
                        VerificarUltimoPedido()
                    End If
                    ' A product described as "DIVERSOS" asks for a description; when it is left
                    ' blank the product's own description is shown, otherwise TxtDescrição1 is not
                    ' set here.
                    If Produtos.estoque_descrição.ToUpper = "DIVERSOS" Then
                        FrmDescrição.ShowDialog()
                        If FrmDescrição.TxtDescrição.Text.Trim = "" Then
                            TxtDescrição1.Text = Produtos.estoque_descrição.Trim
                        End If
                    Else
                        TxtDescrição1.Text = Trim(Produtos.estoque_descrição)
                    End If
                    ' A zero catalog price means the price must be typed: ws_erro is reset first,
                    ' so a value of 1 after FrmValor closes means the entry was cancelled.
                    valorUnitário = Produtos.estoque_tabela
                    If valorUnitário = 0 Then
                        ws_erro = 0
                        Call VerificarValor()
                        FrmValor.ShowDialog()
                        If ws_erro = 1 Then
                            TxtCódigoProduto.Text = ""
                            ' With no item yet, the header VerificarUltimoPedido wrote goes, as when the last item is deleted.
                            If DataGridViewItens.Rows.Count = 0 Then ExcluirCabeçalhoSemItens()
                            Exit Sub
                        End If
                        ' Typed and catalog prices are both rounded to two decimals through
                        ' FormatNumber, e.g. 3,456 becomes 3,46; the dialog field is reset to 0
                        ' for the next zero-priced product.
                        valorUnitário = FormatNumber(FrmValor.txtValor.Text, 2)
                        FrmValor.txtValor.Text = 0
                    Else
                        valorUnitário = FormatNumber(Produtos.estoque_tabela, 2)
                    End If
                    ' lançamento is incremented before InserirItemNoPedido runs.
                    lançamento += 1
                    'Gravar Pedido no banco de dados
                    Call InserirItemNoPedido()

                    TxtDescrição2.Text = " R$ " & " " & valorUnitário
                    espaço = Len(Me.TxtDescrição1.Text)
                    ' The last value is the unit price times the pending quantity, e.g. 2,50 × 3 =
                    ' 7,50, and the item counter grows by 3.
                    UltimoValor = valorUnitário * qtde
                    Itens = Itens + qtde
                    Label1.Text = Itens & " Itens"

                    ' The quantity returns to 1, so the next product is sold as one unit unless a
                    ' new quantity is typed.
                    qtde = 1
                    TxtCódigoProduto.Text = ""
                End If
            End If
        End If
    End Sub
End Class
End Namespace
