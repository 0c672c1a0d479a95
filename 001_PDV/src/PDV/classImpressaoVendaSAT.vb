' Prints the SAT electronic coupon extract for one sale, or for several orders joined in one CF-e,
' either to the configured receipt printer or in a preview window. ParametrosImpressao stores the
' order numbers and the SAT reply fields, then drives a PrintDocument whose three events run in
' order. Cabecalho_Print loads the issuer's data and the consumer's CPF/CNPJ, Corpo_PrintPage
' draws the whole coupon on one page, and Final_Print clears the consumer document. The page body
' walks every joined order's items and accumulates the total, the discount and the approximate tax
' in class fields, which ZerarTotais resets so a repeated rendering starts from zero. On reprints,
' BuscandoDadosXML takes the key, emission stamp, value, consumer and QR signature from the
' authorized CF-e XML instead of the pipe fields.
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports BarcodeLib


Namespace Pdv
''' <summary>
''' Keeps all print state in instance fields, so one instance serves one extract at a time; the
''' fonts and string formats are built once in New and reused by every rendering.
''' </summary>
Public Class classImpressaoVendaSAT
    '**Lê do Form o nº do Pedido**
    Dim NumPedido As String = String.Empty
    ' The orders whose items the extract lists: NumPedido, or all those one CF-e joins.
    Dim Pedidos() As String

    '*Recebe uma string da classepipeVenda, e envia para cá o Pedido e os Pipes*
    Dim PIPES() As String

    '*Numero de Linhas por Página*
    Dim LinhasPorPagina As Single = 0
    '*Contrla qual a Linha que será usada atualmente*
    Dim LinhaAtual As Integer = 0
    '*Objeto usado para Definir a Posição da Impressão Centralizada*
    Dim Centralizado As New StringFormat(StringFormat.GenericDefault)
    '*Objeto usado para Definir a Posição da Impressão alinhada pela Direita*
    Dim CresceDireita As New StringFormat(StringFormat.GenericDefault)
    '*Objeto usado para Definir a Posição da Impressão alinhada pela Esquerda*
    Dim CresceEsquerda As New StringFormat(StringFormat.GenericDefault)

    Dim CanetaDaImpressora As New Pen(Color.Black, 1.0F)

    Dim FonteCupom As Font
    Dim FonteCupomNegrito As Font
    Dim FonteNormalNegrito2 As Font
    Dim FonteCupomTitulo As Font
    Dim FonteCupomTituloNegrito As Font
    Dim FonteCupomGrande As Font
    Dim FonteCupomGrandeNegrito As Font
    Dim FonteRodape As Font
    Dim FonteNormal As Font
    Dim FonteNormalNegrito As Font

    ''' <summary>
    ''' Barcode encoder reused on each rendering; CBarras holds the last key barcode it produced.
    ''' </summary>
    Public b As New BarcodeLib.Barcode
    Public CBarras As Bitmap
    Public CBarras2 As Bitmap
    Public tipo As BarcodeLib.TYPE = 0

    Dim LinhaPontilhada As String = "----------------------------------------------"
    Dim eFantasia As String
    Dim eRazaoSocial As String
    Dim eEndereco As String
    Dim eCNPJ As String
    Dim eIE As String
    ''' <summary>
    ''' Municipal registration, read once when the instance is built, up to 20 characters from the
    ''' SAT section of the INI; the page body turns a Nothing value into an empty string before
    ''' printing it.
    ''' </summary>
    Dim eIM As String = CaixaModulo.Fu_le_Meuini("SAT", "InscricaoMunicipal", 20)
    Dim Prod As Model_Produtos
    ''' <summary>
    ''' Quantity and unit price are kept as strings because they are drawn as text; the item total
    ''' multiplies them back as numbers.
    ''' </summary>
    Dim QteProdPed As String
    Dim ValorProdPed As String
    Dim TotalProd As Decimal
    ''' <summary>
    ''' These sums accumulate across every item of every joined order during one rendering, and
    ''' ZerarTotais clears them after the page or on any early exit.
    ''' </summary>
    Dim TOTALCUPOM As Decimal
    Dim TotalImpostoIBPT As Decimal
    Dim Desconto As Decimal
    ''' <summary>
    ''' Customer code of the last item row read; the delivery block looks it up after the item loop.
    ''' </summary>
    Dim Cli As String
    Dim MsgIBPT As String
    ''' <summary>
    ''' Vertical drawing cursor in page units; each block adds its own spacing before it draws.
    ''' </summary>
    Dim Linha As Single = 0
    ''' <summary>
    ''' CresceDireita uses Near alignment, so text starts at the given x and grows right.
    ''' CresceEsquerda uses Far, so text ends at x and grows left, which lines the numeric columns
    ''' up on their right edge.
    ''' </summary>
    Sub New()
        Me.Centralizado.Alignment = StringAlignment.Center
        Me.CresceDireita.Alignment = StringAlignment.Near
        Me.CresceEsquerda.Alignment = StringAlignment.Far

        FonteRodape = New Font("Arial", 5)
        FonteNormal = New Font("Arial", 7)

        FonteNormalNegrito = New Font("Courier new", 6.5, FontStyle.Bold)
        FonteNormalNegrito2 = New Font("Courier new", 9, FontStyle.Bold)

        FonteCupom = New Font("Tahoma", 6)
        FonteCupomNegrito = New Font("Courier new", 7, FontStyle.Bold)

        FonteCupomTitulo = New Font("Courier new", 10)
        FonteCupomTituloNegrito = New Font("Courier New", 10, FontStyle.Bold)

        FonteCupomGrande = New Font("Tahoma", 7)
        FonteCupomGrandeNegrito = New Font("Tahoma", 7, FontStyle.Bold)

    End Sub

    ''' <summary>
    ''' Only pipe positions 7 to 11 of _Pipes are read, and only when the extract is not a reprint.
    ''' ShowDialog and Print both return after the print events have run, so the disposals below
    ''' follow the whole print run.
    ''' </summary>
    Public Sub ParametrosImpressao(ByVal _NumPedido As String, ByVal _Pipes() As String)
        ' Several orders joined in one CF-e come comma-separated; the first names the extract.
        Pedidos = Split(_NumPedido, ",")
        ' NumPedido, the first order, names the extract and drives the consumer lookup and the
        ' notes, while Pedidos drives the item loop; a single number gives a one-element array.
        NumPedido = Pedidos(0)
        PIPES = _Pipes

        Dim pd As New Printing.PrintDocument

        ' An empty INI entry, read up to 100 characters, leaves the system default printer in
        ' place.
        If CaixaModulo.Fu_le_Meuini("SAT", "ImpPadraoSAT", 100) <> "" Then
            pd.PrinterSettings.PrinterName = CaixaModulo.Fu_le_Meuini("SAT", "ImpPadraoSAT", 100)
        End If

        ' Printing from the preview window runs this event sequence a second time, which is why
        ' the page body resets its totals when it ends.
        AddHandler pd.BeginPrint, AddressOf Cabecalho_Print
        AddHandler pd.PrintPage, AddressOf Corpo_PrintPage
        AddHandler pd.EndPrint, AddressOf Final_Print

        Dim preview As New PrintPreviewDialog
        Dim thedocument As New Printing.PrintDocument
        With preview
            .Document = pd
            .WindowState = FormWindowState.Maximized
            .PrintPreviewControl.Zoom = 2
            .Text = "Cupom SAT"

            ' S shows the preview, from which the user may print; N sends straight to the printer;
            ' any other value does neither.
            If mVariaveisConfig.VisualizaCupomSAT = "S" Then
                .ShowDialog()
            End If
        End With

        If mVariaveisConfig.VisualizaCupomSAT = "N" Then
            pd.Print()

        End If

        preview.Dispose()
        thedocument.Dispose()
        pd.Dispose()

    End Sub
    ''' <summary>
    ''' Runs before the first page of each print run and fills the issuer fields from the Jet
    ''' company database. If no company row matches CodEmpresa, the fields keep whatever they held
    ''' before.
    ''' </summary>
    Public Sub Cabecalho_Print(ByVal sender As Object, ByVal e As Printing.PrintEventArgs)

        ConexaoEmpresa = New OleDbConnection("Provider = Microsoft.Jet.OLEDB.4.0; Data Source=" & CaixaModulo.App_Path() & "Empresa.mdb;User Id=admin;Password=;")
        If ConexaoEmpresa.State = 0 Then
            ConexaoEmpresa.Open()
        End If

        ' Conexao stays open after this handler for BuscaCPFCNPJ and the page body.
        Conexao = New OleDbConnection(PdvModulo.ConnectionString)
        If Conexao.State = 0 Then Conexao.Open()

        '=========================================================
        Sql = "Select * from empresa where código= ?"
        cmd = New OleDbCommand(Sql, ConexaoEmpresa)
        cmd.Parameters.AddWithValue("@codigo", Val(CodEmpresa))
        MyDR = cmd.ExecuteReader
        If MyDR.Read Then
            ' Fantasia and IEstadual may be NULL and become empty strings; cgc, the address parts
            ' and Empresa are read without that check.
            If IsDBNull(MyDR("Fantasia")) Then
                eFantasia = ""
            Else
                eFantasia = MyDR("Fantasia")
            End If
            eCNPJ = MyDR("cgc")
            If IsDBNull(MyDR("IEstadual")) Then
                eIE = ""
            Else
                eIE = MyDR("IEstadual")
            End If
            eEndereco = MyDR("Endereço") & " " & MyDR("numero") & " " & MyDR("bairro") & " " & MyDR("cidade")
            eRazaoSocial = MyDR("Empresa")
        End If
        MyDR.Close()

        ' Called only after the company reader is closed, because it reuses the shared cmd and
        ' MyDR.
        BuscaCPFCNPJ()

    End Sub

    ''' <summary>
    ''' Finds the consumer document from the header row (lançamento = 0) of the first order. When
    ''' nothing matches, cCNPJCPF keeps its value, which Final_Print empties after each run.
    ''' </summary>
    Private Sub BuscaCPFCNPJ()

        Sql = "Select nome, Cliente from pedidos where lançamento = 0 And número = ?"
        cmd = New OleDbCommand(Sql, Conexao)
        cmd.Parameters.AddWithValue("@numero", Val(NumPedido))
        MyDR = cmd.ExecuteReader

        Try
            If MyDR.Read Then

                ' For customer code 0 or 00000 the nome column serves as the document, but only
                ' when it is numeric; otherwise the document comes from the clientes table with
                ' dots and hyphens removed.
                If MyDR("cliente") = "0" Or MyDR("cliente") = "00000" Then

                    If Not IsDBNull(MyDR("nome")) AndAlso IsNumeric(MyDR("nome")) Then
                        cCNPJCPF = MyDR("nome")
                    End If

                Else

                    Sql = "SELECT cgccpf FROM clientes WHERE codigoCliente = ?"
                    cmd = New OleDbCommand(Sql, Conexao)
                    ' The parameter takes the customer code from the current row before the reader
                    ' is closed on the next line; that close must come before the next
                    ' ExecuteReader on the same connection.
                    cmd.Parameters.AddWithValue("@cliente", Val(MyDR("cliente")))
                    MyDR.Close()
                    MyDR = cmd.ExecuteReader

                    If MyDR.Read Then
                        cCNPJCPF = Replace(MyDR("cgccpf"), ".", "").Replace("-", "")
                    End If

                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Erro BuscaCPFCNPJ")
        End Try
        MyDR.Close()

    End Sub

    Public Sub Corpo_PrintPage(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)

        ' The cursor restarts near the top on every rendering.
        Linha = 2

        ' With a logo, the issuer text sits to its right, starting near x 102; without a logo, the
        ' lines are centered on x 145.
        If CaminhoLogoMarca <> "" Then

            ' The bitmap is disposed right after drawing, so the logo file is not held open
            ' between prints.
            Dim LogoMarca As Bitmap = Image.FromFile(CaminhoLogoMarca)
            e.Graphics.DrawImage(LogoMarca, 15, Linha, 80, 70)
            LogoMarca.Dispose()

            Linha += 13
            e.Graphics.DrawString(eFantasia, FonteCupomGrande, Brushes.Black, 102, Linha, CresceDireita)
            Linha += 13
            e.Graphics.DrawString(eRazaoSocial, FonteCupomGrande, Brushes.Black, 105, Linha, Centralizado)
            Linha += 13
            e.Graphics.DrawString(eEndereco, FonteCupom, Brushes.Black, 105, Linha, CresceDireita)
        Else

            Linha += 13
            e.Graphics.DrawString(eFantasia, FonteCupomGrande, Brushes.Black, 145, Linha, Centralizado)


            Linha += 13
            e.Graphics.DrawString(eRazaoSocial, FonteCupomGrande, Brushes.Black, 145, Linha, Centralizado)
            Linha += 13
            e.Graphics.DrawString(eEndereco, FonteCupom, Brushes.Black, 145, Linha, Centralizado)


        End If
        If eIM = Nothing Then eIM = String.Empty
        Linha += 15
        e.Graphics.DrawString("CNPJ:" & eCNPJ & Space(1) & "IE:" & eIE & Space(1) & "IM:" & eIM, FonteNormalNegrito, Brushes.Black, 145, Linha, Centralizado)
        Linha += 8
        e.Graphics.DrawString(LinhaPontilhada, FonteCupomNegrito, Brushes.Black, 5, Linha, CresceDireita)

        Linha += 5

        e.Graphics.DrawString("Extrato No°: " & NumPedido, FonteCupomTituloNegrito, Brushes.Black, 63, Linha, CresceDireita)
        Linha += 15

        e.Graphics.DrawString("CUPOM FISCAL ELETRÔNICO - SAT", FonteCupomTituloNegrito, Brushes.Black, 145, Linha, Centralizado)

        Linha += 10
        e.Graphics.DrawString(LinhaPontilhada, FonteCupomNegrito, Brushes.Black, 5, Linha, CresceDireita)


        Linha += 5
        ' Slashes are stripped here; for registered customers, dots and hyphens were already
        ' removed in BuscaCPFCNPJ.
        e.Graphics.DrawString("CPF/CNPJ do Consumidor: " & Replace(cCNPJCPF, "/", ""), FonteCupomNegrito, Brushes.Black, 5, Linha, CresceDireita)

        Linha += 6
        e.Graphics.DrawString(LinhaPontilhada, FonteCupomNegrito, Brushes.Black, 5, Linha, CresceDireita)

        Linha += 6
        e.Graphics.DrawString("COD | DESC | QTD | UN | VL UNIT R$ |VL ITEM R$", FonteCupomNegrito, Brushes.Black, 5, Linha, CresceDireita)

        Linha += 7
        e.Graphics.DrawString(LinhaPontilhada, FonteCupomNegrito, Brushes.Black, 5, Linha, CresceDireita)

        Linha += 8
        '****************************************************
        '****************************************************
        '****************************************************
        '**********************INICIO PRODUTOS***************
        '****************************************************
        '****************************************************
        '****************************************************
        Sql = "SELECT cliente, produto, qte, valor, desconto,descrição FROM Pedidos WHERE lançamento <> 0 and número = ?"
        Try
            ' Items of every joined order print as one list, with each order's rows read in turn
            ' by the same query.
            For Each Pedido As String In Pedidos
            cmd = New OleDbCommand(Sql, Conexao)
            cmd.Parameters.AddWithValue("@numero", Val(Pedido))
            MyDR = cmd.ExecuteReader
            While MyDR.Read
                Cli = Trim(MyDR("Cliente"))
                QteProdPed = MyDR("qte")
                ' The unit price is rounded to two decimals by Format, and the item total is
                ' computed from that rounded value; for example, 2 at 10.00 gives 20.00.
                ValorProdPed = Format(MyDR("valor"), "##,##0.00")
                'Obtemos o produto
                TotalProd = Format(QteProdPed * ValorProdPed, "##,##0.00")
                ' A row whose product is the pseudo-product DESCONTO prints nothing and only adds
                ' its discount column; any other row prints and adds both its total and its own
                ' discount.
                Prod = BLLProdutos.ConsultarProdutos(MyDR("produto"))
                ' Verifica se é registro é diferente dos pseudo produtos
                If Trim(Prod.Descricao).ToUpper = "DESCONTO" Then
                    Desconto = Desconto + MyDR("desconto")
                Else
                    e.Graphics.DrawString(Prod.Codigo, FonteNormal, Brushes.Black, 2, Linha, CresceDireita)
                    ' The description wraps over two lines of 40 characters, and anything past
                    ' character 80 is not printed. The second line also carries quantity, unit,
                    ' unit price and item total at fixed x positions.
                    e.Graphics.DrawString(Mid(MyDR("Descrição"), 1, 40), FonteNormal, Brushes.Black, 33, Linha, CresceDireita)

                    Linha += 10
                    e.Graphics.DrawString(Mid(MyDR("Descrição"), 41, 40), FonteNormal, Brushes.Black, 2, Linha, CresceDireita)
                    e.Graphics.DrawString(QteProdPed, FonteNormal, Brushes.Black, 183, Linha, CresceEsquerda)
                    e.Graphics.DrawString(Prod.Unidade, FonteNormal, Brushes.Black, 180, Linha, CresceDireita)
                    e.Graphics.DrawString(ValorProdPed, FonteNormal, Brushes.Black, 240, Linha, CresceEsquerda)
                    e.Graphics.DrawString(TotalProd, FonteNormal, Brushes.Black, 285, Linha, CresceEsquerda)
                    Linha += 10

                    TOTALCUPOM = TOTALCUPOM + TotalProd
                    Desconto = Desconto + MyDR("desconto")

                    ' Freight and postage lines still print and count in the total, but they add
                    ' nothing to the tax estimate.
                    If Prod.Descricao.ToUpper() <> "FRETE" And Prod.Descricao.ToUpper() <> "POSTAGEM" And Prod.Descricao.ToUpper() <> "DESCONTO" Then

                        ' The first character of the tax situation picks the rate: 0 uses Tributo,
                        ' 1 or 2 use TributoST, and any other character leaves the estimate
                        ' unchanged. The rate is a percentage of quantity times price; for
                        ' example, 13.45 on 2 x 10.00 adds 2.69. A zero rate only warns, and the
                        ' running sum is rounded to two places at each step.
                        If Mid(Trim(Prod.SitTributária), 1, 1) = "0" Then
                            If Prod.Tributo = 0 Then
                                MsgBox("Produto " & Prod.Codigo & " sem imposto Nacional catalogado. Verificar e Reimprir o Cupom", MsgBoxStyle.Exclamation, "Verificar...")
                            End If
                            TotalImpostoIBPT = Format(TotalImpostoIBPT + Prod.Tributo * (QteProdPed * ValorProdPed) / 100, "0.00")

                        ElseIf Mid(Trim(Prod.SitTributária), 1, 1) = "1" Then
                            If Prod.TributoST = 0 Then
                                MsgBox("Produto " & Prod.Codigo & " sem impostos Importados catalogado. Verificar e Reimprir o Cupom", MsgBoxStyle.Exclamation, "Verificar...")
                            End If
                            TotalImpostoIBPT = Format(TotalImpostoIBPT + Prod.TributoST * (QteProdPed * ValorProdPed) / 100, "0.00")

                        ElseIf Mid(Trim(Prod.SitTributária), 1, 1) = "2" Then
                            If Prod.TributoST = 0 Then
                                MsgBox("Produto " & Prod.Codigo & " sem impostos Importados catalogado. Verificar e Reimprir o Cupom", MsgBoxStyle.Exclamation, "Verificar...")
                            End If
                            TotalImpostoIBPT = Format(TotalImpostoIBPT + Prod.TributoST * (QteProdPed * ValorProdPed) / 100, "0.00")
                        End If
                    End If
                End If
            End While
            MyDR.Close()
            Next

        Catch ex As Exception
            ' Any failure cancels the page and resets the totals, so the next attempt does not
            ' inherit partial sums; Finally still closes the reader.
            MsgBox("Erro ao Inserir Produtos" & Err.Description, MsgBoxStyle.Critical, "Err")
            e.Cancel = True
            ZerarTotais()
            Exit Sub
        Finally
            MyDR.Close()
        End Try

        ' With a discount, the subtotal, discount and net total print separately; for example,
        ' 50.00 with 5.00 off prints a total of 45.00. In both branches, payment lines print only
        ' for nonzero amounts.
        If Desconto <> 0 Then
            Linha += 10
            e.Graphics.DrawString("SubTotal   R$  ", FonteNormal, Brushes.Black, 15, Linha, CresceDireita)
            e.Graphics.DrawString(Format(TOTALCUPOM, "##,##0.00"), FonteNormal, Brushes.Black, 180, Linha, CresceEsquerda)

            Linha += 10
            e.Graphics.DrawString("Desconto   R$  ", FonteNormal, Brushes.Black, 15, Linha, CresceDireita)
            e.Graphics.DrawString(Format(Desconto, "##,##0.00"), FonteNormal, Brushes.Black, 180, Linha, CresceEsquerda)

            Linha += 10
            e.Graphics.DrawString("TOTAL   R$  ", FonteCupomNegrito, Brushes.Black, 15, Linha, CresceDireita)
            e.Graphics.DrawString(Format(TOTALCUPOM - Desconto, "##,##0.00"), FonteCupomNegrito, Brushes.Black, 180, Linha, CresceEsquerda)

            Linha += 10

            If Dinheiro_SAT <> 0 Then
                Linha += 10
                e.Graphics.DrawString("Dinheiro R$: ", FonteNormal, Brushes.Black, 15, Linha, CresceDireita)
                e.Graphics.DrawString(Format(Dinheiro_SAT, "##,##0.00"), FonteNormal, Brushes.Black, 180, Linha, CresceEsquerda)
            End If
            If CartãoDébito_SAT <> 0 Then
                Linha += 10
                e.Graphics.DrawString("Cartão de Débito R$: ", FonteNormal, Brushes.Black, 15, Linha, CresceDireita)
                e.Graphics.DrawString(Format(CartãoDébito_SAT, "##,##0.00"), FonteNormal, Brushes.Black, 180, Linha, CresceEsquerda)
            End If
            If CartaoCredito_SAT <> 0 Then
                Linha += 10
                e.Graphics.DrawString("Cartão de Crédito R$: ", FonteNormal, Brushes.Black, 15, Linha, CresceDireita)
                e.Graphics.DrawString(Format(CartaoCredito_SAT, "##,##0.00"), FonteNormal, Brushes.Black, 180, Linha, CresceEsquerda)
            End If
            If Cheque_SAT <> 0 Then
                Linha += 10
                e.Graphics.DrawString("Cheque R$: ", FonteNormal, Brushes.Black, 15, Linha, CresceDireita)
                e.Graphics.DrawString(Format(Cheque_SAT, "##,##0.00"), FonteNormal, Brushes.Black, 180, Linha, CresceEsquerda)
            End If
            If Outros_SAT <> 0 Then
                Linha += 10
                e.Graphics.DrawString("Outros R$: ", FonteNormal, Brushes.Black, 15, Linha, CresceDireita)
                e.Graphics.DrawString(Format(Outros_SAT, "##,##0.00"), FonteNormal, Brushes.Black, 180, Linha, CresceEsquerda)
            End If
        Else
            Linha += 7
            e.Graphics.DrawString("TOTAL   R$  ", FonteNormalNegrito2, Brushes.Black, 15, Linha, CresceDireita)
            e.Graphics.DrawString(Format(TOTALCUPOM, "##,##0.00"), FonteNormalNegrito2, Brushes.Black, 180, Linha, CresceEsquerda)

            If Dinheiro_SAT <> 0 Then
                Linha += 10
                e.Graphics.DrawString("Dinheiro R$: ", FonteNormal, Brushes.Black, 15, Linha, CresceDireita)
                e.Graphics.DrawString(Format(Dinheiro_SAT, "##,##0.00"), FonteNormal, Brushes.Black, 180, Linha, CresceEsquerda)
            End If
            If CartãoDébito_SAT <> 0 Then
                Linha += 10
                e.Graphics.DrawString("Cartão de Débito R$: ", FonteNormal, Brushes.Black, 15, Linha, CresceDireita)
                e.Graphics.DrawString(Format(CartãoDébito_SAT, "##,##0.00"), FonteNormal, Brushes.Black, 180, Linha, CresceEsquerda)
            End If
            If CartaoCredito_SAT <> 0 Then
                Linha += 10
                e.Graphics.DrawString("Cartão de Crédito R$: ", FonteNormal, Brushes.Black, 15, Linha, CresceDireita)
                e.Graphics.DrawString(Format(CartaoCredito_SAT, "##,##0.00"), FonteNormal, Brushes.Black, 180, Linha, CresceEsquerda)
            End If
            If Cheque_SAT <> 0 Then
                Linha += 10
                e.Graphics.DrawString("Cheque R$: ", FonteNormal, Brushes.Black, 15, Linha, CresceDireita)
                e.Graphics.DrawString(Format(Cheque_SAT, "##,##0.00"), FonteNormal, Brushes.Black, 180, Linha, CresceEsquerda)
            End If
            If Outros_SAT <> 0 Then
                Linha += 10
                e.Graphics.DrawString("Outros R$: ", FonteNormal, Brushes.Black, 15, Linha, CresceDireita)
                e.Graphics.DrawString(Format(Outros_SAT, "##,##0.00"), FonteNormal, Brushes.Black, 180, Linha, CresceEsquerda)
            End If
        End If
        ' The change comes from the receipt form's text box and prints only when it is above zero.
        If FrmRecebimento.txtTroco.Text > 0 Then
            Linha += 10
            e.Graphics.DrawString("Troco R$: ", FonteNormal, Brushes.Black, 15, Linha, CresceDireita)
            e.Graphics.DrawString(FrmRecebimento.txtTroco.Text, FonteNormal, Brushes.Black, 180, Linha, CresceEsquerda)
        End If


        Linha += 15
        ' A blank INI entry is filled with the default message and written back, so later reads
        ' return it.
        Dim MensagemFixa As String = CaixaModulo.Fu_le_Meuini("SAT", "MensagemFixa", 100)
        If MensagemFixa = "" Then
            WritePrivateProfileString("SAT", "MensagemFixa", "*ICMS a ser recolhido conforme LC 123/2006 - Simples Nacional*", ArquivoIni)
            MensagemFixa = "*ICMS a ser recolhido conforme LC 123/2006 - Simples Nacional*"
        End If
        e.Graphics.DrawString(MensagemFixa, FonteCupom, Brushes.Black, 5, Linha, CresceDireita)


        Linha += 10
        e.Graphics.DrawString(LinhaPontilhada, FonteCupomNegrito, Brushes.Black, 5, Linha, CresceDireita)


        ' Reopens Conexao only if it was closed after Cabecalho_Print.
        If Conexao.State = 0 Then Conexao.Open()

        ' Delivery data print only for a customer code other than 0 that has an address row; Cli
        ' holds the code from the last item row read.
        Sql = "select razaosocial, Rua  & ', ' & Numero  as Endere from clientes,enderecos where codigocliente <> 0 and "
        Sql = Sql & " codigocliente = codcli And codigocliente = ?"
        cmd = New OleDbCommand(Sql, Conexao)
        cmd.Parameters.AddWithValue("@cliente", Val(Cli))
        MyDR = cmd.ExecuteReader

        If MyDR.Read Then
            Linha += 10
            e.Graphics.DrawString("DADOS PARA ENTREGA", FonteCupomNegrito, Brushes.Black, 5, Linha, CresceDireita)
            Linha += 18
            e.Graphics.DrawString("Endereço: ", FonteCupomNegrito, Brushes.Black, 5, Linha, CresceDireita)
            e.Graphics.DrawString(MyDR("Endere"), FonteNormalNegrito, Brushes.Black, 70, Linha, CresceDireita)
            Linha += 25
            e.Graphics.DrawString("Destinatário: ", FonteCupomNegrito, Brushes.Black, 5, Linha, CresceDireita)
            e.Graphics.DrawString(MyDR("RazaoSocial"), FonteNormalNegrito, Brushes.Black, 100, Linha, CresceDireita)
            Linha += 15
            e.Graphics.DrawString(LinhaPontilhada, FonteCupomNegrito, Brushes.Black, 5, Linha, CresceDireita)
            Linha += 5
        End If
        MyDR.Close()

        Dim Msg1, Msg2, Msg3 As String
        Msg1 = ""
        Msg2 = ""
        Msg3 = ""

        ' Up to three optional INI messages of up to 70 characters each; each prints only when it
        ' is set.
        If CaixaModulo.Fu_le_Meuini("SAT", "Msg1", 70) <> "" Then
            Msg1 = CaixaModulo.Fu_le_Meuini("SAT", "Msg1", 70)
            Linha += 10
            e.Graphics.DrawString(Msg1, FonteCupom, Brushes.Black, 5, Linha, CresceDireita)
        End If
        If CaixaModulo.Fu_le_Meuini("SAT", "Msg2", 70) <> "" Then
            Msg2 = CaixaModulo.Fu_le_Meuini("SAT", "Msg2", 70)
            Linha += 10
            e.Graphics.DrawString(Msg2, FonteCupom, Brushes.Black, 5, Linha, CresceDireita)
        End If
        If CaixaModulo.Fu_le_Meuini("SAT", "Msg3", 70) <> "" Then
            Msg3 = CaixaModulo.Fu_le_Meuini("SAT", "Msg3", 70)
            Linha += 10
            e.Graphics.DrawString(Msg3, FonteCupom, Brushes.Black, 5, Linha, CresceDireita)
        End If

        ' Notes come from the first order only and print in two slices of 48 characters, the
        ' second starting at position 49.
        PedidoTotais = BLLPedidoTotais.ConsultarPedidoTotais(NumPedido)

        If PedidoTotais.obs <> "" Then

            Linha += 57

            e.Graphics.DrawString(Mid(PedidoTotais.obs, 1, 48), FonteNormalNegrito, Brushes.Black, 5, Linha, CresceDireita)

            Linha += 70

            e.Graphics.DrawString(Mid(PedidoTotais.obs, 49, 48), FonteNormalNegrito, Brushes.Black, 5, Linha, CresceDireita)

        End If

        Linha += 15
        ' The percentage is the tax estimate over the gross total before discount; for example,
        ' 2.69 over 20.00 gives 13.45%. The message splits over two lines at character 66.
        MsgIBPT = " Val Aprox dos Tributos: R$ " & Format(TotalImpostoIBPT, "0.00") & "(" & Format(TotalImpostoIBPT / TOTALCUPOM * 100, "0.00") & "%)" & " " &
                  "Fonte: IBPT (conforme Lei Fed. 12.741/2012)"
        e.Graphics.DrawString(Mid(MsgIBPT, 1, 66), FonteCupom, Brushes.Black, 5, Linha, CresceDireita)

        Linha += 10
        e.Graphics.DrawString(Mid(MsgIBPT, 67, 112), FonteCupom, Brushes.Black, 5, Linha, CresceDireita)

        Linha += 10
        e.Graphics.DrawString(LinhaPontilhada, FonteCupomNegrito, Brushes.Black, 5, Linha, CresceDireita)

        '******************************************************************************************************
        '******************************************************************************************************
        '******************************************************************************************************
        '******************************************************************************************************
        '******************************************************************************************************

        Linha += 5
        ' Serial number of the SAT device, read from the INI up to 20 characters.
        e.Graphics.DrawString("SAT No°: ", FonteNormal, Brushes.Black, 75, Linha, CresceDireita)
        e.Graphics.DrawString(CaixaModulo.Fu_le_Meuini("SAT", "SerialSAT", 20), FonteNormalNegrito2, Brushes.Black, 130, Linha, CresceDireita)

        Linha += 11

        ' Prints the clock time when the page is rendered, not the emission time.
        e.Graphics.DrawString(Now, FonteNormal, Brushes.Black, 142, Linha, Centralizado)

        Dim A1 As String
        Dim A2 As String
        Dim A3 As String
        Dim A4 As String
        Dim A5 As String

        ' Both branches feed A1 to A5 to the same key line, barcode and QR code. On a reprint they
        ' come from the CF-e XML in the order BuscandoDadosXML builds; on a fresh sale they come
        ' from pipe positions 8, 7, 9, 10 and 11, in that order.
        If Reimpressao = "S" Then
            Dim rsult As New ArrayList
            rsult = BuscandoDadosXML()
            If rsult.Count < 5 Then
                e.Cancel = True
                ZerarTotais()
                Exit Sub
            End If

            A1 = rsult(0)
            A2 = rsult(1)
            A3 = rsult(2)
            A4 = rsult(3)
            A5 = rsult(4)
        Else

            A1 = PIPES(8)
            A2 = PIPES(7)
            A3 = PIPES(9)
            A4 = PIPES(10)
            A5 = PIPES(11)

        End If

        ' Groups the first 44 characters into 11 blocks of 4 for reading, so 12345678... becomes
        ' 1234 5678 ...; a shorter key leaves empty blocks between the spaces.
        A1 = Mid(A1, 1, 4) & " " & Mid(A1, 5, 4) & " " & Mid(A1, 9, 4) & " " & Mid(A1, 13, 4) & " " & Mid(A1, 17, 4) & " " & Mid(A1, 21, 4) & " " & Mid(A1, 25, 4) & " " & Mid(A1, 29, 4) & " " & Mid(A1, 33, 4) & " " & Mid(A1, 37, 4) & " " & Mid(A1, 41, 4)
        Linha += 13
        e.Graphics.DrawString(A1, FonteNormal, Brushes.Black, 142, Linha, Centralizado)

        '*******************************************************************
        '*******************************************************************
        '**************** GERA O BARRAS DA CHAVE ***************************
        '*******************************************************************
        '*******************************************************************
        Me.tipo = BarcodeLib.TYPE.CODE128
        ' The display spaces are removed, so the barcode and the QR code carry the bare key.
        A1 = Replace(A1, " ", "")
        CBarras = b.Encode(tipo, A1, Color.Black, Color.White)
        Linha += 12
        e.Graphics.DrawImage(CBarras, -2, CDec(Linha), 290, 40)


        Dim encoder As New MessagingToolkit.QRCode.Codec.QRCodeEncoder()

        ' The QR content is the five values joined by pipes, in the order A1 to A5.
        Dim _img As Bitmap = encoder.Encode(A1 & "|" & A2 & "|" & A3 & "|" & A4 & "|" & A5)

        ' The cursor moves past the 40-unit barcode here, and past the 150-unit QR image below.
        Linha += 50
        e.Graphics.DrawImage(_img, 70, CDec(Linha), 150, 150)


        Linha += 150
        e.Graphics.DrawString(LinhaPontilhada, FonteCupomNegrito, Brushes.Black, 5, Linha, CresceDireita)


        ' Reset at the end of a successful page, so a second rendering, such as printing from the
        ' preview, recomputes the totals from zero.
        ZerarTotais()

    End Sub

    ''' <summary>
    ''' Clears the cursor and the three accumulated sums; it runs at the end of each page and on
    ''' each early exit of Corpo_PrintPage.
    ''' </summary>
    Private Sub ZerarTotais()
        Linha = 0
        TOTALCUPOM = 0
        Desconto = 0
        TotalImpostoIBPT = 0
    End Sub

    ''' <summary>
    ''' Runs after the last page and empties the consumer document, so a later extract with no
    ''' consumer found does not reuse it.
    ''' </summary>
    Private Sub Final_Print(ByVal sender As System.Object, ByVal byvale As System.Drawing.Printing.PrintEventArgs)

        cCNPJCPF = ""

    End Sub

    ''' <summary>
    ''' Used for reprints. Loads the authorized CF-e XML for the row selected in frmSATExplore and
    ''' returns, in order: the row's column 5 value, the emission date and time joined, the total
    ''' with a decimal comma, the consumer CPF or CNPJ, and the QR signature.
    ''' </summary>
    Public Function BuscandoDadosXML() As ArrayList

        Dim dEmi As String = String.Empty
        Dim hEmi As String = String.Empty
        Dim vProd As String = String.Empty
        Dim CPFCNPJ As String = String.Empty
        Dim QRCODE As String = String.Empty
        ' The folder name comes from the column 1 text in a dd/mm/yyyy layout, taking characters
        ' 4-5 and 7-10 to form mm-yyyy; the file name is CFe followed by the column 5 value.
        Dim Mes As String = Mid(frmSATExplore.dgvPedidosSAT.CurrentRow.Cells(1).Value, 4, 2) & "-" & Mid(frmSATExplore.dgvPedidosSAT.CurrentRow.Cells(1).Value, 7, 4)

        Dim lista As New ArrayList

        Try

            Dim doc As XDocument = XDocument.Load(PastaSistema & "\SAT\Autorizadas\" & Mes & "\CFe" & frmSATExplore.dgvPedidosSAT.CurrentRow.Cells(5).Value & ".xml")

            ' Each loop keeps the value of the last matching element; an absent child yields
            ' Nothing.
            For Each nNFe In doc.Descendants("ide")
                dEmi = nNFe.<dEmi>.Value
                hEmi = nNFe.<hEmi>.Value
                QRCODE = nNFe.<assinaturaQRCODE>.Value
            Next

            For Each vProdt In doc.Descendants("total")
                ' The XML decimal point becomes a comma before the value goes into the QR content.
                vProd = Replace(vProdt.<vCFe>.Value, ".", ",")
            Next

            For Each dest In doc.Descendants("dest")
                CPFCNPJ = dest.<CPF>.Value
                ' CPF is tried first, and CNPJ only when the CPF element is absent; with neither,
                ' the entry is Nothing.
                If CPFCNPJ Is Nothing Then CPFCNPJ = dest.<CNPJ>.Value
            Next

            lista.Add(frmSATExplore.dgvPedidosSAT.CurrentRow.Cells(5).Value)
            lista.Add(dEmi & hEmi)
            lista.Add(vProd)
            lista.Add(CPFCNPJ)
            lista.Add(QRCODE)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' On a load or parse failure the list comes back short or empty, and the caller cancels
        ' the page when it holds fewer than five entries.
        Return lista

    End Function

End Class
End Namespace
