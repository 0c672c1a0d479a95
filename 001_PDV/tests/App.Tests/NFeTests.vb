Imports System.IO
Imports Pdv

<SobAvisos>
Public Class NFeTests
    ' NFCe_Gerenciador reads an authorised NFC-e back through NFe.LoadXml: products and protocol.
    <Fact>
    Public Sub LoadXmlReadsItemsAndProtocol()
        Dim caminho = Path.GetTempFileName()
        File.WriteAllText(caminho, "<nfeProc xmlns=""http://www.portalfiscal.inf.br/nfe""><NFe><infNFe><ide><nNF>12</nNF></ide>" &
            "<det><prod><cProd>1</cProd><xProd>CAFE</xProd></prod></det><det><prod><cProd>2</cProd><xProd>PAO</xProd></prod></det>" &
            "</infNFe></NFe><protNFe><infProt><chNFe>35261200000000000000650010000000121000000120</chNFe><cStat>100</cStat></infProt></protNFe></nfeProc>")
        Dim nota As New NFe
        nota.LoadXml(caminho)
        Assert.Equal("12", nota.Ide.nNF)
        Assert.Equal({"CAFE", "PAO"}, nota.Det.Prod.Select(Function(p) p.xProd).ToArray())
        Assert.Equal("100", nota.infProtNFe.sCtat)
        File.Delete(caminho)
    End Sub
End Class
