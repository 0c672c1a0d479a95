' Prints a second copy of a non-fiscal receipt for the order in NúmeroDoPedido. It prints on the
' printer named in the ini file, either directly or through a maximized preview.
' ImprimirSegundaVia attaches three PrintDocument handlers. Begin_Print2Via loads the order rows
' and seller and cancels the job if either is missing. ImprimeCupom2Via_PrintPage draws the
' header, item rows, totals, payments and footer messages, and End_Print2Via clears the discount
' total and closes the shared connection. Paging state is shared through ponteiro, ContaRegistros,
' paginaAtual and Contador and the class totals, so the handlers depend on running in that order
' within one job.
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Namespace Pdv
Public Class cImpressao_Cupom_Nao_Fiscal
    ''' <summary>
    ''' Business-layer objects and the model values they return; the lists and models are
    ''' overwritten by lookups in Begin_Print2Via and PrintPage rather than accumulated.
    ''' </summary>
    Public OListadePedidos As New BLL.Pedidos
    Public ListaDePedidos As New List(Of Model.Pedidos)
    Public OCliente As New BLL.Clientes
    Public Cliente As New Model.Clientes
    Public oVendedor As New BLL.vendedores
    Public Vendedor As New Model.Vendedores
    ''' <summary>
    ''' ocaixa fills caixa with the payment rows for the order when the cashier's name replaces the
    ''' seller's on the receipt.
    ''' </summary>
    Public ocaixa As New BLL.Caixa
    Public caixa As New List(Of Model.Caixa)
    ''' <summary>
    ''' These totals live across PrintPage calls. TCompra is reset after the total line, TDesconto
    ''' at the end of the job, and ContraValeLoja at the start of each job and in the voucher branch.
    ''' </summary>
    Public TCompra, TDesconto, ContraValeLoja, Troco, ValorRecebido As Decimal
    ''' <summary>
    ''' Holds the first non-blank observation from the caixa rows; it is reset to empty in the
    ''' footer before those rows are read, then printed under the payments.
    ''' </summary>
    Dim obs As String
    Public Sub ImprimirSegundaVia()
        ' A blank [SAT] impPadraoSAT entry stops here with a message before any document is built.
        If Fu_le_Meuini("SAT", "impPadraoSAT", 200).Trim = "" Then
            MsgBox("Verificar impressora padrão no arquivo ini [SAT]imppadraoSAT=", MsgBoxStyle.Information)
            Exit Sub
        End If
        Dim oDoc As New PrintDocument
        oDoc.PrinterSettings.PrinterName = Fu_le_Meuini("SAT", "impPadraoSAT", 200).Trim
        ' Handlers are attached before the preview-or-print choice, because both paths raise the
        ' same BeginPrint, PrintPage and EndPrint sequence and a preview renders its pages through
        ' these same handlers.
        AddHandler oDoc.BeginPrint, AddressOf Begin_Print2Via
        AddHandler oDoc.PrintPage, AddressOf ImprimeCupom2Via_PrintPage
        AddHandler oDoc.EndPrint, AddressOf End_Print2Via
        Dim oPrev As New PrintPreviewDialog
        ' Only S, in any case, in [Caixa] VisualizarPedido opens the preview; any other value,
        ' including blank, prints straight to the printer.
        If Fu_le_Meuini("Caixa", "VisualizarPedido", 3).ToUpper() = "S" Then
            Try
                'vizualiza o relatorio
                With oPrev
                    .Document = oDoc
                    .WindowState = FormWindowState.Maximized
                    Dim z = oPrev.PrintPreviewControl
                    ' Zoom 1.0 shows the slip at 100 percent.
                    z.Zoom = 1.0
                    .Text = "Cupom 2° Via"
                    .ShowDialog()
                End With
            Catch ex As Exception
                MsgBox("Erro Imprimir Segunda Via. " & Err.Description)
            End Try
        Else
            'imprimi o relatorio
            Try
                oDoc.Print()
            Catch ex As Exception
                MsgBox("erro durante impressão. " & Err.Description, MsgBoxStyle.Critical)
            End Try
        End If
    End Sub
    Public Sub Begin_Print2Via(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        'conta o número de Pedidos a serem impressos
        ContraValeLoja = Nothing
        ' Rows are fetched for the shared order number NúmeroDoPedido; setting e.Cancel stops the
        ' job before any page is drawn, so PrintPage can index ListaDePedidos(0) without a check.
        ListaDePedidos = OListadePedidos.ConsultarPedidoItens(NúmeroDoPedido)
        If ListaDePedidos Is Nothing OrElse ListaDePedidos.Count = 0 Then
            MsgBox("Itens do pedido não localizados.", MsgBoxStyle.Critical)
            e.Cancel = True
            Exit Sub
        End If

        ' The seller comes from the first row's vendedor code; PrintPage prints Vendedor.Nome
        ' without a null check, so the job is cancelled here when the lookup fails.
        Vendedor = oVendedor.ConsultarvendedorPorCódigo(ListaDePedidos(0).vendedor)
        If Vendedor Is Nothing Then
            MsgBox("Vendedor não localizado: " & ListaDePedidos(0).vendedor, MsgBoxStyle.Critical)
            e.Cancel = True
            Exit Sub
        End If
        ' ponteiro is the next row index PrintPage reads and ContaRegistros the row count; the
        ' footer prints once ponteiro reaches ContaRegistros, and paginaAtual = 1 makes the first
        ' page draw the header.
        ContaRegistros = ListaDePedidos.Count
        ponteiro = 1
        paginaAtual = 1
    End Sub
    Public Sub ImprimeCupom2Via_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' espaco is the running vertical position in page units, restarting at 1 on every page;
        ' most lines advance it by 12, ini header lines by 20.
        Dim espaco As Integer = 1
        Dim contaItem As Integer = 0
        Dim leftMargin As Single = e.MarginBounds.Left
        Dim topMargin As Single = e.MarginBounds.Top
        Dim rightMargin As Single = e.MarginBounds.Right
        Dim bottomMargin As Single = e.MarginBounds.Bottom

        'Startar a Fonte 
        Dim oSF = New StringFormat(StringFormat.GenericDefault)
        ' oSF centers, oSF1 is left-aligned and oSF2 right-aligns, so with oSF2 the x coordinate
        ' is the right edge of a column, which keeps the numeric columns lined up.
        oSF.Alignment = StringAlignment.Center
        Dim oSF1 = New StringFormat(StringFormat.GenericDefault)
        oSF1.Alignment = StringAlignment.Near
        Dim oSF2 = New StringFormat(StringFormat.GenericDefault)
        oSF2.Alignment = StringAlignment.Far
        ' These GDI objects are created on every page and handed to Liberar at the end, and also
        ' on the early exit when the cashier lookup fails.
        Dim oPen As New Pen(Color.Black, 1)
        Dim minhaFont1 As New Font("Arial", 7, FontStyle.Bold)
        Dim minhaFont2 As New Font("Arial", 12, FontStyle.Bold)
        Dim minhaFont3 As New Font("Arial", 10, FontStyle.Bold)
        Dim minhaFont4 As New Font("Arial", 6, FontStyle.Regular)
        Dim minhaFont5 As New Font("Arial", 7, FontStyle.Regular)
        Dim minhaFont6 As New Font("Lucida Sans Unicode", 8, FontStyle.Regular)
        Dim minhaFont7 As New Font("Lucida Sans Unicode", 10, FontStyle.Regular)
        Dim minhaFont8 As New Font("Lucida Sans Unicode", 9, FontStyle.Regular)
        Dim minhaFont9 As New Font("Lucida Sans Unicode", 11, FontStyle.Regular)
        Dim Linha As String = "---------------------------------------------------------------------------------"

        '------------------------------Cabeçalho----------------------------------

        If paginaAtual = 1 Then
            ' Bumping paginaAtual at once keeps the header off every later page of the job.
            paginaAtual = paginaAtual + 1
            e.Graphics.DrawString(Pdv.FrmPrincipal.Empresas.Fantasia, minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            espaco = espaco + 12
            ' Each CabPed line is read once to test and once to draw, and is skipped when blank,
            ' so only present lines move espaco down.
            If Fu_le_Meuini("Pedido", "CabPed1", 50).Trim <> "" Then
                espaco = espaco + 12
                e.Graphics.DrawString(Trim(Fu_le_Meuini("Pedido", "CabPed1", 50).Trim), minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            End If
            If Fu_le_Meuini("Pedido", "CabPed2", 50).Trim <> "" Then
                espaco = espaco + 20
                e.Graphics.DrawString(Trim(Fu_le_Meuini("Pedido", "CabPed2", 50).Trim), minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            End If
            If Fu_le_Meuini("Pedido", "CabPed3", 50).Trim <> "" Then
                espaco = espaco + 20
                e.Graphics.DrawString(Trim(Fu_le_Meuini("Pedido", "CabPed3", 50).Trim), minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            End If
            If Fu_le_Meuini("Pedido", "CabPed4", 50).Trim <> "" Then
                espaco = espaco + 20
                e.Graphics.DrawString(Trim(Fu_le_Meuini("Pedido", "CabPed4", 50).Trim), minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            End If
            If Fu_le_Meuini("Pedido", "CabPed5", 50).Trim <> "" Then
                espaco = espaco + 20
                e.Graphics.DrawString(Trim(Fu_le_Meuini("Pedido", "CabPed5", 50).Trim), minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            End If
            espaco = espaco + 12
            e.Graphics.DrawString(Linha, minhaFont6, Brushes.Black, 5, espaco, oSF)
            espaco = espaco + 12
            ' A positive customer code prints a pickup line with the order number and a name: the
            ' name typed on the order wins, then the customer's RazaoSocial, then Não catalogado
            ' when the code has no record. Other orders print only the order number.
            If ListaDePedidos(0).cliente > 0 Then
                espaco = espaco + 12
                e.Graphics.DrawString("Retira: " & ListaDePedidos(0).número, minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
                espaco = espaco + 12
                If ListaDePedidos(0).nome.Trim = "" Then
                    Cliente = OCliente.ConsultarClientePorCódigo(ListaDePedidos(0).cliente)
                    If Cliente Is Nothing Then
                        e.Graphics.DrawString("Nome  : Não catalogado", minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
                    Else
                        e.Graphics.DrawString("Nome  : " & Cliente.RazaoSocial, minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
                    End If
                Else
                    e.Graphics.DrawString("Nome  : " & ListaDePedidos(0).nome, minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
                End If
            Else
                e.Graphics.DrawString("Pedido: " & ListaDePedidos(0).número, minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            End If

            espaco = espaco + 12
            ' With the default one-inch margin MarginBounds.Left is 100, so the date starts at x
            ' 100 and the time at x 225 on the same line.
            e.Graphics.DrawString("Data: " & ListaDePedidos(0).data, minhaFont6, Brushes.Black, leftMargin - 0, espaco, New StringFormat)
            e.Graphics.DrawString(ListaDePedidos(0).hora, minhaFont6, Brushes.Black, leftMargin + 125, espaco, New StringFormat)

            espaco = espaco + 12
            ' With [PDV] ResponsavelRecebimento = S, the name printed is the operator of the first
            ' caixa row for this order instead of the seller. Vendedor is replaced, so the voucher
            ' slip later shows the same person. With no caixa rows, the seller loaded in
            ' Begin_Print2Via is kept.
            If Fu_le_Meuini("PDV", "ResponsavelRecebimento", 3).Trim.ToUpper = "S" Then
                caixa = ocaixa.ConsultarcaixaPorDocumento(ListaDePedidos(0).número)
                If caixa Is Nothing Then
                    MsgBox("Pedido não encontrado em caixa.", MsgBoxStyle.Critical)
                    e.Graphics.DrawString("Vendedor: " & Vendedor.Nome, minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
                Else
                    Vendedor = oVendedor.ConsultarvendedorPorCódigo(caixa(0).operador)
                    If Vendedor Is Nothing Then
                        MsgBox("Vendedor não localizado: " & ListaDePedidos(0).vendedor, MsgBoxStyle.Critical)
                        ' Returning here ends PrintPage with HasMorePages still False, so the job
                        ' stops after this partial header.
                        Liberar(oSF, oSF1, oSF2, oPen, minhaFont1, minhaFont2, minhaFont3, minhaFont4, minhaFont5, minhaFont6, minhaFont7, minhaFont8, minhaFont9)
                        Exit Sub
                    End If
                    e.Graphics.DrawString("Vendedor: " & Vendedor.Nome, minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
                End If
            Else
                e.Graphics.DrawString("Vendedor: " & Vendedor.Nome, minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            End If

            espaco = espaco + 12
            e.Graphics.DrawString(Linha, minhaFont6, Brushes.Black, 5, espaco, oSF)
            espaco = espaco + 12
            ' Column headings sit at x 5, 65, 140, 183 and 250; the item values below are
            ' right-aligned to end at 163, 230 and 283.
            e.Graphics.DrawString("Produto", minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            e.Graphics.DrawString("Descrição", minhaFont6, Brushes.Black, 65, espaco, New StringFormat)
            e.Graphics.DrawString("Qte", minhaFont6, Brushes.Black, 140, espaco, New StringFormat)
            e.Graphics.DrawString("Unitário", minhaFont6, Brushes.Black, 183, espaco, New StringFormat)
            e.Graphics.DrawString("Valor", minhaFont6, Brushes.Black, 250, espaco, New StringFormat)
            espaco = espaco + 12
            e.Graphics.DrawString(Linha, minhaFont6, Brushes.Black, 5, espaco, oSF)

            Dim linesPerPage As Single = CInt(e.MarginBounds.Height / minhaFont6.GetHeight(e.Graphics))
            contaItem = 9
        End If
        ' Contador counts rows drawn on this page and restarts on each page; the loop resumes at
        ' ponteiro, the next row not yet drawn.
        Contador = 1
        For a As Integer = ponteiro To ContaRegistros - 1
            ' A row whose trimmed description is DESCONTO, in any case, prints as a single
            ' discount line. Any other row prints its description lines and then a line with code,
            ' quantity, unit price and line total.
            If Trim(ListaDePedidos(a).Descrição.ToUpper) <> "DESCONTO" Then
                ' Descriptions are split into at most two 50-character lines, so with Mid any
                ' characters past position 100 are not printed; a 70-character text prints as
                ' lines of 50 and 20.
                If ListaDePedidos(a).Descrição.Length > 50 Then
                    contaItem = contaItem + 2
                    espaco = espaco + 12
                    ' With the default margin of 100, leftMargin - 95 is x 5, the same column as
                    ' the header text.
                    e.Graphics.DrawString(Mid(ListaDePedidos(a).Descrição, 1, 50), minhaFont6, Brushes.Black,
                                       leftMargin - 95, espaco, New StringFormat)
                    espaco = espaco + 12
                    e.Graphics.DrawString(Mid(ListaDePedidos(a).Descrição, 51, 50), minhaFont6, Brushes.Black,
                                       leftMargin - 95, espaco, New StringFormat)
                Else
                    contaItem = contaItem + 1
                    espaco = espaco + 12
                    e.Graphics.DrawString(Mid(ListaDePedidos(a).Descrição, 1, 50), minhaFont6, Brushes.Black,
                                       leftMargin - 95, espaco, New StringFormat)
                End If
                ' A non-blank second description prints after a leading asterisk. It gets a second
                ' line only when the first description was over 50 characters. Otherwise a long
                ' Descrição2 is cut at 50 characters, the "* " prefix included.
                If ListaDePedidos(a).Descrição2.Trim <> "" Then
                    If ListaDePedidos(a).Descrição.Length > 50 Then
                        contaItem = contaItem + 1
                        espaco = espaco + 12
                        e.Graphics.DrawString(Mid("* " & ListaDePedidos(a).Descrição2, 1, 50), minhaFont6, Brushes.Black,
                                           leftMargin - 95, espaco, New StringFormat)
                        espaco = espaco + 12
                        e.Graphics.DrawString(Mid("* " & ListaDePedidos(a).Descrição2, 51, 50), minhaFont6, Brushes.Black,
                             leftMargin - 95, espaco, New StringFormat)
                    Else
                        contaItem = contaItem + 1
                        espaco = espaco + 12
                        e.Graphics.DrawString(Mid("* " & ListaDePedidos(a).Descrição2, 1, 50), minhaFont6, Brushes.Black,
                                              leftMargin - 95, espaco, New StringFormat)
                    End If
                End If
                contaItem = contaItem + 1
                espaco = espaco + 12
                e.Graphics.DrawString(ListaDePedidos(a).produto, minhaFont6, Brushes.Black,
                                       leftMargin - 95, espaco, New StringFormat)
                ' Example: qte 3 and valor 2.50 print 3, 2.50 and 7.50, with two decimals and
                ' thousands grouping in the current culture's separators.
                e.Graphics.DrawString(ListaDePedidos(a).qte, minhaFont6, Brushes.Black, 163, espaco, oSF2)
                e.Graphics.DrawString(Format(Convert.ToDouble(ListaDePedidos(a).valor), "###,##0.00"), minhaFont6, Brushes.Black, 230, espaco, oSF2)
                e.Graphics.DrawString(Format((ListaDePedidos(a).qte * ListaDePedidos(a).valor), "###,##0.00").ToString(), minhaFont6, Brushes.Black, 283, espaco, oSF2)
            Else
                'Desconto
                contaItem = contaItem + 1
                espaco = espaco + 12
                e.Graphics.DrawString("Desconto", minhaFont6, Brushes.Black,
                                 leftMargin - 95, espaco, New StringFormat)
                e.Graphics.DrawString(Format(ListaDePedidos(a).valor, "###,##0.00").ToString(), minhaFont6, Brushes.Black, 283, espaco, oSF2)

            End If
            ' Both totals add up on every row, discount rows included. Example: an item with qte
            ' 2, valor 10 and desconto 1 adds 19 to TCompra and 1 to TDesconto.
            TCompra += (ListaDePedidos(a).qte * ListaDePedidos(a).valor) - ListaDePedidos(a).desconto
            TDesconto += ListaDePedidos(a).desconto
            Contador = Contador + 1
            ponteiro = ponteiro + 1
            ' Contador starts at 1 and is bumped after each row, so a page holds 40 rows. The 40th
            ' row makes it 41 and, when rows remain, asks for another page, which resumes at ponteiro.
            If Contador > 40 AndAlso ponteiro < ContaRegistros Then
                e.HasMorePages = True
                Exit For
            End If
        Next

        ' Reached only after the last row is drawn; a page that set HasMorePages leaves ponteiro
        ' below ContaRegistros and skips the footer.
        If ponteiro = ContaRegistros Then
            '------------------------------Rodapé----------------------------------
            espaco = espaco + 12
            e.Graphics.DrawString(Linha, minhaFont6, Brushes.Black, 5, espaco, oSF)

            ' Subtotal and discount lines appear when any discount was accumulated or the first
            ' row has a positive desconto. They sit 13 and 28 units below the rule, and espaco
            ' then jumps 48 to clear them.
            If Convert.ToDouble(TDesconto) <> CDbl("0,00") Or ListaDePedidos(0).desconto > 0 Then
                e.Graphics.DrawString("Sub Total", minhaFont7, Brushes.Black, 5, espaco + 13, New StringFormat)
                e.Graphics.DrawString(Format(TCompra, "###,##0.00").ToString(), minhaFont8, Brushes.Black, 284, espaco + 13, oSF2)

                e.Graphics.DrawString("Desconto", minhaFont7, Brushes.Black, 5, espaco + 28, New StringFormat)
                e.Graphics.DrawString(Format(TDesconto, "###,##0.00").ToString(), minhaFont8, Brushes.Black, 284, espaco + 28, oSF2)
                e.Graphics.DrawString(Linha, minhaFont6, Brushes.Black, 5, espaco, oSF)

                espaco = espaco + 48
            Else
                espaco = espaco + 15
            End If


            e.Graphics.DrawString("TOTAL", minhaFont9, Brushes.Black, 5, espaco, New StringFormat)
            ' An item's positive desconto is already off TCompra. A DESCONTO row (valor = desconto < 0)
            ' adds 0 to TCompra, so its amount comes off through TDesconto.
            If TDesconto > 0 Then
                e.Graphics.DrawString(Format(TCompra, "###,##0.00").ToString, minhaFont9, Brushes.Black, 286, espaco, oSF2)
            ElseIf TDesconto < 0 Then
                ' Example: an item with qte 1 and valor 10 plus a DESCONTO row with valor and
                ' desconto -2 give TCompra 10 and TDesconto -2, so TOTAL prints 8.00.
                e.Graphics.DrawString(Format(TCompra + TDesconto, "###,##0.00").ToString, minhaFont9, Brushes.Black, 286, espaco, oSF2)
            Else
                e.Graphics.DrawString(Format(TCompra, "###,##0.00").ToString, minhaFont9, Brushes.Black, 286, espaco, oSF2)
            End If
            ' TCompra is zeroed here, after the total line, so the next job starts from zero;
            ' TDesconto is cleared only in End_Print2Via.
            TCompra = Nothing
            ValorRecebido = Nothing
            obs = ""

            ' When [PDV] ListaTroco is S and the order has customer code 0, payments print with
            ' change lines. Otherwise they print with the store-voucher check instead.
            If Fu_le_Meuini("PDV", "ListaTroco", 3).Trim.ToUpper = "S" And ListaDePedidos(0).cliente = 0 Then
                Troco = Nothing
                ' The OleDb provider binds ? markers by position, so the @documento name is only a
                ' label; a Nothing order number is sent as an empty string.
                Sql = "select * from caixa where caixa.documento = ?"
                cmd = New OleDbCommand(Sql, Conexao)
                cmd.Parameters.AddWithValue("@documento", If(NúmeroDoPedido, ""))
                ' The shared connection is opened only when closed and stays open for the rest of
                ' the job; End_Print2Via closes it.
                If Conexao.State = ConnectionState.Closed Then
                    Conexao.Open()
                End If
                Dim leitor As OleDbDataReader = cmd.ExecuteReader
                ' Each caixa row prints its payment type and amount, 15 units apart, and obs keeps
                ' the first non-blank observation among the rows.
                Do While leitor.Read()
                    e.Graphics.DrawString(leitor.Item("Recebimento"), minhaFont6, Brushes.Black, 5, espaco + 20, New StringFormat)
                    e.Graphics.DrawString(Format(leitor.Item("Valor"), "###,##0.00").ToString(), minhaFont6, Brushes.Black, 284, espaco + 20, oSF2)
                    espaco = espaco + 15
                    If obs.Trim = "" Then obs = leitor.Item("obs").ToString()
                    ' Change is computed only for a DINHEIRO row whose received amount differs
                    ' from its value, and the last such row wins. Example: valor 45 and
                    ' valorrecebido 50 give Troco 5 and ValorRecebido 50.
                    If leitor.Item("valorrecebido") <> leitor.Item("valor") And leitor.Item("recebimento") = "DINHEIRO" Then
                        Troco = leitor.Item("valorrecebido") - leitor.Item("valor")
                        ValorRecebido = leitor.Item("valorrecebido")
                    End If
                Loop
                leitor.Close()
                ' From the procurarpedido screen, change comes from the caixa rows and prints only
                ' when positive. From any other screen it is read from FrmTelaReceber.txtTroco,
                ' whose text must parse as a number for CDbl.
                If Tela = "procurarpedido" Then
                    If Troco > 0 Then
                        e.Graphics.DrawString("RECEBIDO", minhaFont6, Brushes.Black, 5, espaco + 20, New StringFormat)
                        e.Graphics.DrawString(Format(ValorRecebido, "###,##0.00").ToString(), minhaFont6, Brushes.Black, 284, espaco + 20, oSF2)
                        espaco = espaco + 15
                        e.Graphics.DrawString("TROCO", minhaFont6, Brushes.Black, 5, espaco + 20, New StringFormat)
                        e.Graphics.DrawString(Format(Troco, "###,##0.00").ToString(), minhaFont6, Brushes.Black, 284, espaco + 20, oSF2)
                        espaco = espaco + 15
                    End If
                Else
                    If CDbl(FrmTelaReceber.txtTroco.Text.Trim) <> 0 Then
                        e.Graphics.DrawString("TROCO", minhaFont6, Brushes.Black, 5, espaco + 20, New StringFormat)
                        e.Graphics.DrawString(Format(CDbl(FrmTelaReceber.txtTroco.Text), "###,##0.00"), minhaFont6, Brushes.Black, 284, espaco + 20, oSF2)
                        espaco = espaco + 15
                    End If
                End If
                espaco = espaco + 15
                e.Graphics.DrawString(obs, minhaFont9, Brushes.Black, 5, espaco, New StringFormat)
            Else
                Sql = "select * from caixa where caixa.documento = ?"
                cmd = New OleDbCommand(Sql, Conexao)
                cmd.Parameters.AddWithValue("@documento", If(NúmeroDoPedido, ""))
                If Conexao.State = ConnectionState.Closed Then
                    Conexao.Open()
                End If
                Dim leitor As OleDbDataReader = cmd.ExecuteReader
                ContraValeLoja = Nothing
                Do While leitor.Read()
                    e.Graphics.DrawString(leitor.Item("Recebimento"), minhaFont6, Brushes.Black, 5, espaco + 20, New StringFormat)
                    e.Graphics.DrawString(Format(leitor.Item("Valor"), "###,##0.00").ToString(), minhaFont6, Brushes.Black, 284, espaco + 20, oSF2)
                    espaco = espaco + 15
                    ' ContraValeLoja takes the Valor of the last row whose payment type contains
                    ' CONTRA VALE LOJA, in any case; the slip below prints it negated.
                    If leitor.Item("Recebimento").ToString().ToUpper().Contains("CONTRA VALE LOJA") Then ContraValeLoja = leitor.Item("Valor")
                    If obs.Trim = "" Then obs = leitor.Item("obs").ToString()
                Loop
                leitor.Close()
                espaco = espaco + 15
                e.Graphics.DrawString(obs, minhaFont9, Brushes.Black, 5, espaco, New StringFormat)
            End If

            espaco = espaco + 12
            e.Graphics.DrawString(Linha, minhaFont6, Brushes.Black, 5, espaco, oSF)

            ' Up to three ini footer messages print, each skipped when blank.
            If Fu_le_Meuini("Pedido", "mensagem1", 50).Trim <> "" Then
                espaco = espaco + 12
                e.Graphics.DrawString(Trim(Fu_le_Meuini("Pedido", "mensagem1", 50).Trim), minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            End If
            If Fu_le_Meuini("Pedido", "mensagem2", 50).Trim <> "" Then
                espaco = espaco + 12
                e.Graphics.DrawString(Trim(Fu_le_Meuini("Pedido", "mensagem2", 50).Trim), minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            End If
            If Fu_le_Meuini("Pedido", "mensagem3", 50).Trim <> "" Then
                espaco = espaco + 12
                e.Graphics.DrawString(Trim(Fu_le_Meuini("Pedido", "mensagem3", 50).Trim), minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            End If

            espaco = espaco + 12
            e.Graphics.DrawString(Linha, minhaFont6, Brushes.Black, 5, espaco, oSF)


        End If
        '------------------------------Cupom contra vale loja----------------------------------
        If ContraValeLoja <> Nothing Then
            ' A nonzero ContraValeLoja, since a Decimal compared with Nothing is compared with 0,
            ' appends a voucher slip 60 units lower. The slip repeats the company name, header
            ' lines, order number, date, time and current Vendedor.
            espaco = espaco + 60
            e.Graphics.DrawString(Pdv.FrmPrincipal.Empresas.Fantasia, minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            If Fu_le_Meuini("Pedido", "CabPed1", 50).Trim <> "" Then
                espaco = espaco + 12
                e.Graphics.DrawString(Trim(Fu_le_Meuini("Pedido", "CabPed1", 50).Trim), minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            End If
            If Fu_le_Meuini("Pedido", "CabPed2", 50).Trim <> "" Then
                espaco = espaco + 20
                e.Graphics.DrawString(Trim(Fu_le_Meuini("Pedido", "CabPed2", 50).Trim), minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            End If
            If Fu_le_Meuini("Pedido", "CabPed3", 50).Trim <> "" Then
                espaco = espaco + 20
                e.Graphics.DrawString(Trim(Fu_le_Meuini("Pedido", "CabPed3", 50).Trim), minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            End If
            If Fu_le_Meuini("Pedido", "CabPed4", 50).Trim <> "" Then
                espaco = espaco + 20
                e.Graphics.DrawString(Trim(Fu_le_Meuini("Pedido", "CabPed4", 50).Trim), minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            End If
            If Fu_le_Meuini("Pedido", "CabPed5", 50).Trim <> "" Then
                espaco = espaco + 20
                e.Graphics.DrawString(Trim(Fu_le_Meuini("Pedido", "CabPed5", 50).Trim), minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            End If
            espaco = espaco + 12
            e.Graphics.DrawString(Linha, minhaFont6, Brushes.Black, 5, espaco, oSF)
            espaco = espaco + 12
            e.Graphics.DrawString("Pedido: " & ListaDePedidos(0).número, minhaFont6, Brushes.Black, 5, espaco, New StringFormat)
            e.Graphics.DrawString("Data: " & ListaDePedidos(0).data, minhaFont6, Brushes.Black, leftMargin - 0, espaco, New StringFormat)
            e.Graphics.DrawString(ListaDePedidos(0).hora, minhaFont6, Brushes.Black, leftMargin + 125, espaco, New StringFormat)
            espaco = espaco + 12
            e.Graphics.DrawString("Vendedor: " & Vendedor.Nome, minhaFont6, Brushes.Black, 5, espaco, New StringFormat)

            espaco = espaco + 24
            ' Example: a stored ContraValeLoja of -30 prints Contra-Vale R$ 30.00, with the
            ' culture's decimal separator.
            e.Graphics.DrawString("Contra-Vale R$ " & FormatNumber(ContraValeLoja * -1, 2), minhaFont6, Brushes.Black, 5, espaco, New StringFormat)

            espaco = espaco + 12
            e.Graphics.DrawString(Linha, minhaFont6, Brushes.Black, 5, espaco, oSF)
        End If
        '------------------------------------------------------------------------

        Liberar(oSF, oSF1, oSF2, oPen, minhaFont1, minhaFont2, minhaFont3, minhaFont4, minhaFont5, minhaFont6, minhaFont7, minhaFont8, minhaFont9)
    End Sub
    ''' <summary>
    ''' Disposes each font, pen and StringFormat passed in; each argument must be non-null, because
    ''' Dispose is called on it directly.
    ''' </summary>
    Private Sub Liberar(ByVal ParamArray itens() As IDisposable)
        For Each item As IDisposable In itens
            item.Dispose()
        Next
    End Sub
    ''' <summary>
    ''' Clears TDesconto, which PrintPage never resets, so the next job starts at zero, and closes
    ''' the connection PrintPage opened.
    ''' </summary>
    Private Sub End_Print2Via(ByVal sender As Object, ByVal byvale As System.Drawing.Printing.PrintEventArgs)
        TDesconto = Nothing
        If Conexao.State = ConnectionState.Open Then Conexao.Close()

    End Sub

End Class
End Namespace
