' Loads and prints data for the order search form, working on shared state such as Conexao, the
' Sql/MySql strings, the data adapter, Empresa and NúmeroDoPedido. ChamaViewItensDoPedido fills
' the items grid for one order number. BtnImprimir_Click prints a slip for the selected search
' row: a cash withdrawal receipt or an opening-balance receipt when the order number is 0,
' otherwise a second copy of the non-fiscal coupon. Prepara_cupom writes the listed orders to a
' per-machine text file and sends it to the shell print verb. InserirItemNoPedidoEstorno copies an
' order's items under a new order number with negated values.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports MessagingToolkit.QRCode.Codec
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports Pdv.BLL
Imports Pdv.Model
Namespace Pdv
Partial Public Class frmProcurarPedido
    Inherits System.Windows.Forms.Form

    Private Sub DataGridProcuraPed_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridProcuraPed.CellContentClick


    End Sub
    ''' <summary>
    ''' Opens the shared connection only when it is closed (State 0), fills a fresh DataSet from the
    ''' Pedidos rows of this order whose lançamento is above 0, binds it and styles the grid. The
    ''' connection is closed at the end even if it was already open on entry.
    ''' </summary>
    Private Sub ChamaViewItensDoPedido(número As Double)
        If Conexao.State = 0 Then
            Conexao = New OleDb.OleDbConnection(ConnectionString)
            Conexao.Open()
        End If
        Me.Cursor = Cursors.WaitCursor
        ' format(...,'0.00') returns text, so a valor of 12.5 reaches the grid as "12.50" and
        ' sorts as a string, not a number.
        Sql = "SELECT produto,descrição,qte,format(valor,'0.00') as Valor,format(desconto,'0.00') as desconto FROM Pedidos where lançamento >0 and " & _
        " número =" & número


        ' Clearing the source first drops the previous order's bound columns before the new table
        ' is attached.
        Me.DataGridViewItens.DataSource = Nothing
        da = New OleDb.OleDbDataAdapter(Sql, Conexao)
        ds = New DataSet
        da.Fill(ds, "Pedido")
        'caso o digitador de uma grande na Venda, não quer que de datagrid sue os outros tb
        Me.DataGridViewItens.DataSource = ds.Tables("Pedido")
        ' layout dos dados 

        With DataGridViewItens.RowTemplate
            .Height = 20
            .MinimumHeight = 20
        End With

        DataGridViewItens.GridColor = Color.Red
        DataGridViewItens.CellBorderStyle = DataGridViewCellBorderStyle.None
        DataGridViewItens.BackgroundColor = Color.LightGray
        DataGridViewItens.DefaultCellStyle.SelectionBackColor = Color.Green
        DataGridViewItens.DefaultCellStyle.SelectionForeColor = Color.Yellow
        DataGridViewItens.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        DataGridViewItens.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        DataGridViewItens.AllowUserToResizeColumns = False
        DataGridViewItens.RowsDefaultCellStyle.BackColor = Color.Bisque
        DataGridViewItens.AlternatingRowsDefaultCellStyle.BackColor = Color.Beige
        ' These column lookups must match the SELECT aliases above. A missing name makes Item
        ' throw and leaves the wait cursor on.
        DataGridViewItens.Columns.Item("produto").Width = 70
        DataGridViewItens.Columns.Item("Descrição").Width = 250
        DataGridViewItens.Columns.Item("Qte").Width = 50
        DataGridViewItens.Columns.Item("VALOR").Width = 80
        DataGridViewItens.Columns.Item("VALOR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridViewItens.Columns.Item("desconto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Me.Cursor = Cursors.Default
        If Conexao.State = ConnectionState.Open Then Conexao.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub DataGridProcuraPed_CellContextMenuStripChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridProcuraPed.CellContextMenuStripChanged

    End Sub

    ''' <summary>
    ''' Prints the receipt for the first selected row of the search grid. When the setting returns
    ''' "S" (case and surrounding spaces ignored), the user is asked to confirm first.
    ''' </summary>
    Private Sub BtnImprimir_Click(sender As Object, e As EventArgs) Handles BtnImprimir.Click
        Tela = "procurarpedido"

        If DataGridProcuraPed.SelectedRows.Count = 0 Then
            MsgBox("Selecionar pedido.", vbCritical + vbOKOnly)
            Exit Sub
        End If
        If Fu_le_Meuini("pedido", "PerguntarImprimir", 3).Trim.ToUpper = "S"
            If MsgBox("Confirma impressão do pedido?", vbQuestion + vbYesNo) = vbNo Then Exit Sub
        End If

        ' Cell 0 holds the order number. Rows numbered 0 are cash movements, and the text in cell
        ' 3 picks the slip: "Sangria" is tested before "SALDO", so a description holding both
        ' prints only the withdrawal slip.
        NúmeroDoPedido = DataGridProcuraPed.SelectedRows.Item(0).Cells(0).Value


        'Valor do pedido/comanda ou recibo de sangria,suprimento e retirada
        If NúmeroDoPedido = 0 And DataGridProcuraPed.SelectedRows.Item(0).Cells(3).Value.ToString.ToUpper.Contains("SANGRIA") Then
            Dim Printer As New Printer
            ' Slashes and colons are replaced in the date and time so the document name has no
            ' such characters.
            Printer.DocumentName = "Sangria -" & Empresa.Fantasia & "-" & Format(Today, "dd/MM/yyyy").Replace("/", "-") + "-" & TimeOfDay.ToShortTimeString.Replace(":", "")
            Printer.FontName = "Courier New"
            Printer.FontBold = True
            ' The company record is reloaded here, after DocumentName has already used the
            ' previous Empresa value.
            Empresa = oempresa.ConsultarEmpresaPorCódigo(CódigoDaEmpresa)
            Printer.Print()
            Printer.Print(Empresa.Fantasia)
            Printer.Print(Today)
            Printer.Print("------------------------------------------")
            Printer.Print()
            Printer.Print("Sangria")
            Printer.Print("Data: " & DataGridProcuraPed.SelectedRows.Item(0).Cells(2).Value.ToString)
            Printer.Print("Descrição : " & DataGridProcuraPed.SelectedRows.Item(0).Cells(3).Value.ToString)
            ' FormatNumber rounds to two decimals in the current culture, so a cell value of 150
            ' prints as 150.00 or 150,00.
            Printer.Print("Valor     : " & FormatNumber(DataGridProcuraPed.SelectedRows.Item(0).Cells(4).Value.ToString, 2))
            Printer.Print()
            Printer.Print("------------------------------------------")
            Printer.Print()
            Printer.EndDoc()
            Exit Sub
        End If

        'Valor do pedido/comanda ou recibo de sangria,suprimento e retirada
        If NúmeroDoPedido = 0 And DataGridProcuraPed.SelectedRows.Item(0).Cells(3).Value.ToString.ToUpper.Contains("SALDO") Then
            Dim Printer As New Printer
            Printer.DocumentName = "SaldoInicial -" & Empresa.Fantasia & "-" & Format(Today, "dd/MM/yyyy").Replace("/", "-") + "-" & TimeOfDay.ToShortTimeString.Replace(":", "")
            Printer.FontName = "Courier New"
            Printer.FontBold = True
            Empresa = oempresa.ConsultarEmpresaPorCódigo(CódigoDaEmpresa)
            Printer.Print()
            Printer.Print(Empresa.Fantasia)
            Printer.Print(Today)
            Printer.Print("------------------------------------------")
            Printer.Print()
            Printer.Print("Abertura de Caixa")
            ' Mid keeps the first 10 characters of the cell's text, which is the date part when
            ' the cell holds a date and time.
            Printer.Print("Data: " & Mid(DataGridProcuraPed.SelectedRows.Item(0).Cells(2).Value.ToString, 1, 10))
            Printer.Print("Operador: " & NomeOperador)
            Printer.Print("Descrição : " & DataGridProcuraPed.SelectedRows.Item(0).Cells(3).Value.ToString)
            Printer.Print("Valor     : " & FormatNumber(DataGridProcuraPed.SelectedRows.Item(0).Cells(4).Value.ToString, 2))
            Printer.Print()
            Printer.Print("------------------------------------------")
            Printer.Print()
            Printer.EndDoc()
            Exit Sub
        End If


        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'IMPRESSÃO CAIXA E CUPOM NÃO FISCAL
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Me.Cursor = Cursors.WaitCursor
        ' Any row that is not a withdrawal or opening balance is printed as a second copy of the
        ' coupon. NúmeroDoPedido is set above and reset to 0 afterwards so it does not carry over
        ' into later actions.
        Dim Imp As New cImpressao_Cupom_Nao_Fiscal
        Imp.ImprimirSegundaVia()
        Me.Cursor = Cursors.Default
        NúmeroDoPedido = 0


    End Sub
    ''' <summary>
    ''' Builds a plain-text listing of every row in the search grid, with a header and the summary
    ''' label at the end, then prints it. The file name includes the machine name, and the file is
    ''' deleted first so each run starts from an empty file.
    ''' </summary>
    Private Sub Prepara_cupom()
        Dim mArquivo = App_Path() & "\cupom-" & Environment.MachineName & ".txt"
        If File.Exists(mArquivo) Then File.Delete(mArquivo)
        Empresa = oempresa.ConsultarEmpresaPorCódigo(1)
        Cupom.log(String.Format(Empresa.Fantasia), mArquivo)
        Cupom.log(String.Format("Pedidos do Período: " & Today), mArquivo)
        Cupom.log(String.Format("--------------------------------"), mArquivo)
        Cupom.log(String.Format("Pedido     Data            Valor"), mArquivo)
        Cupom.log(String.Format("--------------------------------"), mArquivo)
        Dim mLen As Integer
        For Each Item In DataGridProcuraPed.Rows
            ' Pads the value to 10 characters on the right: "12,50" has length 5, so 5 spaces go
            ' in front. A value longer than 10 characters gives a negative count, which Space
            ' rejects with an exception.
            mLen = 10 - Len(DataGridProcuraPed.Rows(Item.Index).Cells("valor").Value)
            Cupom.log(String.Format(DataGridProcuraPed.Rows(Item.Index).Cells("pedido").Value & " -  " & DataGridProcuraPed.Rows(Item.Index).Cells("data").Value & "  " & Space(mLen) & DataGridProcuraPed.Rows(Item.Index).Cells("valor").Value), mArquivo)
        Next
        Cupom.log(String.Format("--------------------------------"), mArquivo)
        Cupom.log(String.Format(Label9.Text), mArquivo)
        ' The "Print" verb makes the shell print the file with the program associated with .txt
        ' files, without showing a window.
        Dim objProcess As New Process()
        objProcess.StartInfo.FileName = mArquivo
        objProcess.StartInfo.Verb = "Print"
        objProcess.StartInfo.CreateNoWindow = True
        objProcess.Start()
    End Sub

    Private Sub RadioResumo_Click(sender As Object, e As EventArgs) Handles RadioResumo.Click

    End Sub

    Private Sub RadioProdutos_Click(sender As Object, e As EventArgs) Handles RadioProdutos.Click

    End Sub

    ''' <summary>
    ''' CheckedChanged fires for both checking and unchecking, so each change of this radio re-runs
    ''' the filter.
    ''' </summary>
    Private Sub RadioComandasAberto_CheckedChanged(sender As Object, e As EventArgs) Handles RadioComandasAberto.CheckedChanged
        BotãoFiltrar.PerformClick()
    End Sub

    Private Sub RadioPedidosRecebidos_CheckedChanged(sender As Object, e As EventArgs) Handles RadioPedidosRecebidos.CheckedChanged
        BotãoFiltrar.PerformClick()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Reverses an order in two passes: it first reads max(Número) to choose the next order number
    ''' (1 when the table is empty), then inserts one negated copy of each item. The items come from
    ''' the order in NúmeroDoPedido, so that variable must be set before the call.
    ''' </summary>
    Public Sub InserirItemNoPedidoEstorno(numped As String)
        Conexao = New OleDb.OleDbConnection(ConnectionString)
        If Conexao.State = 0 Then Conexao.Open()
        'Pega Ultimo número de Pedido
        Try
            MySql = " select max(Número) as UltimoPedido from Pedidos "
            cmd = New OleDbCommand(MySql, Conexao)
            MyDrCódigo = cmd.ExecuteReader
            If MyDrCódigo.Read Then
                If IsDBNull(MyDrCódigo("UltimoPedido")) Then
                    'abertura de caixa
                    NúmeroEstorno = 1
                Else
                    NúmeroEstorno = MyDrCódigo("UltimoPedido") + 1
                End If
            End If
            MeuLog.log(String.Format(Now & " - PDV - verificado último pedido: " & MySql), App_Path() & "LOGPDV.dat")
        Catch ex As Exception
            MsgBox(ex.Message)
            MeuLog.log(String.Format(Now & " - PDV - Erro verificando ultimo pedido: " & Err.Description & " " & MySql), App_Path() & "LOGPDV.dat")
            ' When the number cannot be read, nothing is inserted. The Finally block still closes
            ' the reader and the connection.
            Exit Sub
        Finally
            If MyDrCódigo IsNot Nothing Then MyDrCódigo.Close()
            Conexao.Close()
        End Try

        'grava itens 
        ListadePedidos = Opedidos.ConsultarPedidoItens(NúmeroDoPedido)
        ' A Nothing result stops the reversal with a warning. An empty list passes this check and
        ' inserts no rows, with no message.
        If ListadePedidos Is Nothing Then
            MsgBox("Atenção! pedido não estornado.", vbCritical + vbOKOnly)
            Exit Sub
        End If
        Conexao = New OleDb.OleDbConnection(ConnectionString)
        If Conexao.State = 0 Then Conexao.Open()

        ' Each item becomes one INSERT. Numbers and fixed values are concatenated into the SQL,
        ' while the text fields go through "?" placeholders.
        For ctd = 0 To ListadePedidos.Count - 1
            Dim ValoresTexto As New List(Of String)
            MySql = "Insert into Pedidos(número, lançamento, Produto, referência, Cliente, Vendedor, Qte, Valor, desconto, Custo, Data, pagto, operação, Status, Flag, hora, nome, transporte, Condição, obs, SeuPedido, PerIcms, "
            MySql += "ValIcms, PerIpi, ValIpi, DataDeEntrega, Comissao, tabela, Representante, ComissRepres, statuspedido, tipoPedido, descrição, descrição2, acrescimo, "
            MySql += "faturar, faturado, faltas, pesoproduto, volume, numnota, emissão, orçamento,comanda,chave,cupom,cancelado)"
            MySql += " Values(" & NúmeroEstorno & ", " & ListadePedidos(ctd).lançamento & ", ?,?," & ListadePedidos(ctd).cliente & ","
            ValoresTexto.Add(If(ListadePedidos(ctd).produto, ""))
            ValoresTexto.Add(If(ListadePedidos(ctd).referência, ""))
            MySql += ListadePedidos(ctd).vendedor & ",'"
            MySql += ListadePedidos(ctd).qte & "',"
            ' The value is negated so the reversal offsets the original: an item of 25 is written
            ' as -25.
            MySql += "'" & (ListadePedidos(ctd).valor * -1) & "',"
            MySql += "'" & ListadePedidos(ctd).desconto & "',"
            MySql += "'" & ListadePedidos(ctd).custo & "',"
            MySql += "'" & FormatDateTime(Today, DateFormat.ShortDate) & "',"
            MySql += "0,1,"
            MySql += "'01','0','" & ListadePedidos(ctd).hora & "',"
            MySql += "?,0,0,"
            ValoresTexto.Add(If(ListadePedidos(ctd).nome, ""))
            ' The observation and SeuPedido both record the original order number, which links the
            ' reversal back to it.
            MySql += "'Cancelado: " & NúmeroDoPedido & "',"
            MySql += "'" & NúmeroDoPedido & "','"
            MySql += "0','0',"
            MySql += "'0','0',"
            MySql += "null,"
            MySql += "'0','1',"
            MySql += ListadePedidos(ctd).vendedor & ","
            MySql += "'0','"
            MySql += "00"
            MySql += "','0',"
            MySql += "?,"
            ValoresTexto.Add(If(ListadePedidos(ctd).Descrição, ""))
            MySql += "' ','0'"
            MySql += ",'0'" 'acréscimo
            MySql += ",'0'" 'faturar
            MySql += ",'0'" 'faturado
            MySql += ",'0'" 'faltas
            MySql += ",'0'" 'pesoproduto
            MySql += ",'0' " 'volume
            MySql += ",'" & ws_nota & "'" 'numeronota
            MySql += ",' ' " 'emissão
            MySql += ",' ' " 'orçamento
            MySql += ",?" 'mComanda
            ValoresTexto.Add(If(ListadePedidos(ctd).Comanda, ""))
            ' Takes 44 characters from the SAT cancellation file name, starting 8 characters past
            ' the event path's length, as the SAT key.
            MySql += ",'" & Mid(NomeArquivoSatCancel, PathEvento.Length + 8, 44) & "','0','0'" 'Chave SAT,cupom,cancelado
            MySql += ")"
            Try
                cmd = New OleDb.OleDbCommand(MySql, Conexao)
                cmd.CommandText = MySql
                ' OleDb binds "?" by position, so these values must be added in the same order as
                ' their placeholders: produto, referência, nome, Descrição, Comanda.
                For Each ValorTexto In ValoresTexto
                    cmd.Parameters.AddWithValue("?", ValorTexto)
                Next
                cmd.ExecuteNonQuery()
                MeuLog.log(String.Format(Now & " - PDV - estorno - Inserido Itens no pedido: " & MySql), App_Path() & "LOGPDV.dat")
            Catch ex As Exception
                ' A failed item is reported and logged, and the loop moves on to the next item, so
                ' a reversal can be only partly written.
                MsgBox("Erro Gravando Item do Pedido: " & ctd & " " & Err.Description)
                MeuLog.log(String.Format(Now & " - PDV - estorno - Erro Inserindo itens no pedido: " & Err.Description & " " & MySql), App_Path() & "LOGPDV.dat")
            End Try
        Next
        Conexao.Close()
    End Sub

End Class
End Namespace
