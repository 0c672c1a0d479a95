Imports Pdv

<SobAvisos>
Public Class SATVendaTests
    Private Const Venda As String = "<CFe><infCFe versaoDadosEnt=""0.07""><ide><CNPJ>16716114000172</CNPJ><signAC>SGR-SAT</signAC><numeroCaixa>001</numeroCaixa></ide>" &
        "<emit><CNPJ>08723218000186</CNPJ><IE>149626224113</IE></emit><dest><CPF>11122233396</CPF></dest>" &
        "<det nItem=""1""><prod><cProd>10</cProd><xProd>CAFE</xProd><CFOP>5102</CFOP><uCom>UN</uCom><qCom>2.0000</qCom><vUnCom>5.50</vUnCom><indRegra>A</indRegra></prod></det>" &
        "<det nItem=""2""><prod><cProd>20</cProd><xProd>PAO</xProd><CFOP>{0}</CFOP><uCom>UN</uCom><qCom>1.0000</qCom><vUnCom>4.00</vUnCom><indRegra>A</indRegra></prod></det>" &
        "<total/><pgto><MP><cMP>01</cMP><vMP>{1}</vMP></MP></pgto></infCFe></CFe>"

    ' classGeraVendaSAT sends the sale to the SAT only when cTratamentoXML_Venda finds no fault.
    <Fact>
    Public Sub VendaCompletaPassa()
        Dim Trata As New cTratamentoXML_Venda
        Trata.VerificaXML_Venda(String.Format(Venda, "5102", "15.00"))
        Assert.False(ModuloSAT.ErroXML, ModuloSAT.MsgErro)
    End Sub

    ' Each fault is reported on its own line: here a bad CFOP and a payment below the 15.00 total.
    <Fact>
    Public Sub FaltasSaoListadas()
        Dim Trata As New cTratamentoXML_Venda
        Trata.VerificaXML_Venda(String.Format(Venda, "51", "14.99"))
        Assert.True(ModuloSAT.ErroXML)
        Assert.Equal(2, ModuloSAT.MsgErro.Split({vbCrLf}, StringSplitOptions.None).Length)
        Assert.Contains("Item 2: CFOP", ModuloSAT.MsgErro)
        Assert.Contains("menor que o total", ModuloSAT.MsgErro)
    End Sub
End Class
