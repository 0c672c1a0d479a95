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
            If xmlVENDA <> "" Then
                Dim TrataXML As New cTratamentoXML_Venda
                TrataXML.VerificaXML_Venda(xmlVENDA)
                If ErroXML Then
                    MsgBox(MsgErro, MsgBoxStyle.Critical, "Verificar!")
                Else
                    PedidoTotais = BLLPedidoTotais.ConsultarPedidoTotais(Pedido)
                    ' The extract lists the items of every order the CF-e joins.
                    VendaSAT.EnviaXML(xmlVENDA, String.Join(",", VendaManual.ListaPedidos))
                    VendaSAT.Trata_Retorno_da_Venda()
                End If
                ErroXML = False
                MsgErro = ""
            End If
        End If
        TipoEmissaoSAT = ""
    End Sub
End Class
End Namespace
