Namespace Pdv
''' <summary>
''' Manual CF-e of the orders selected on the Caixa screen: one order goes through the normal SAT
''' sale, several orders of one client are joined in one CF-e (cGeraXMLVenda_Manual).
''' </summary>
Public Class cImpressaoManual_CupomFiscal

    Public Sub Verifica_Metodo_Impressao_CFe()
        If mVariaveisConfig.SATEcfAtivo <> "S" Then
            MsgBox("Equipamento SAT desativado. Ative o SAT na configuração do caixa para emitir o Cupom Fiscal.", MsgBoxStyle.Exclamation, "CFe-SAT")
            Exit Sub
        End If
        If FuncaoSAT Is Nothing Then
            MsgBox("Módulo SAT não configurado.", MsgBoxStyle.Exclamation, "CFe-SAT")
            Exit Sub
        End If
        If Caixa.DataGridView1.SelectedRows.Count = 0 Then Exit Sub

        Dim Pedido As String = CStr(Caixa.DataGridView1.SelectedRows(0).Cells(0).Value)
        NumPedido = Pedido
        ' Payments are read from the order's records, not from the receiving screen.
        TipoEmissaoSAT = "Busca"
        Dim VendaSAT As New classGeraVendaSAT
        If Caixa.DataGridView1.SelectedRows.Count = 1 Then
            VendaSAT.GerandoVendaSAT(Pedido)
        Else
            xmlVENDA = ""
            Dim VendaManual As New cGeraXMLVenda_Manual
            VendaManual.OrganizandoPedidos()
            EnviandoCFe(VendaManual.ListaPedidos)
        End If
        TipoEmissaoSAT = ""
    End Sub

    ''' <summary>
    ''' Sends the CF-e cGeraXMLVenda_Manual joined (xmlVENDA) for several orders: it is kept under
    ''' the first one, and its extract lists the items of all of them.
    ''' </summary>
    Public Sub EnviandoCFe(Pedidos As List(Of String))
        If xmlVENDA = "" Then Exit Sub
        Dim TrataXML As New cTratamentoXML_Venda
        TrataXML.VerificaXML_Venda(xmlVENDA)
        If ErroXML Then
            MsgBox(MsgErro, MsgBoxStyle.Critical, "Verificar!")
        Else
            NumPedido = Pedidos(0)
            PedidoTotais = BLLPedidoTotais.ConsultarPedidoTotais(Pedidos(0))
            Dim VendaSAT As New classGeraVendaSAT
            VendaSAT.EnviaXML(xmlVENDA, String.Join(",", Pedidos))
            VendaSAT.Trata_Retorno_da_Venda()
        End If
        ErroXML = False
        MsgErro = ""
    End Sub
End Class
End Namespace
