' Reads an electronic invoice XML file into plain objects with string fields. LoadXml walks the
' document with LINQ to XML and copies the text of each known element into the nested Ide, Emit,
' Det and infProtNFe objects, which the NFe instance creates up front. No value is parsed or
' checked: every field keeps the raw element text, and an absent element leaves Nothing in its
' field. Callers read the public fields after LoadXml returns.
Imports System.Xml.Linq

Namespace Pdv
Public Class NFe
    Public Id As String
    ''' <summary>
    ''' These members are created with the instance, so LoadXml only assigns their fields and never
    ''' replaces the objects themselves.
    ''' </summary>
    Public Ide As New IdeNF
    Public Emit As New EmitNF
    Public Det As New DetNf
    Public infProtNFe As New infprot


    ''' <summary>
    ''' Errors are not caught here: a missing or malformed file makes XDocument.Load throw, and the
    ''' exception reaches the caller. Calling this twice on the same instance overwrites the
    ''' single-value fields but appends the products to Det.Prod a second time.
    ''' </summary>
    Public Sub LoadXml(ByVal Caminho As String)
        Dim doc As XDocument
        doc = XDocument.Load(Caminho)
        ' Every element name is qualified with this namespace; an element outside it does not
        ' match, and its field stays Nothing.
        Dim ns As XNamespace = "http://www.portalfiscal.inf.br/nfe"

        ' Descendants searches the whole tree, so if more than one ide node exists, the fields end
        ' up holding the values of the last one.
        For Each noIde In doc.Descendants(ns + "ide")
            ' Value on an element sequence returns the text of the first element, or Nothing when
            ' the sequence is empty, so a missing tag does not throw.
            Ide.cUF = noIde.Elements(ns + "cUF").Value
            Ide.cNF = noIde.Elements(ns + "cNF").Value
            Ide.natOp = noIde.Elements(ns + "natOp").Value
            Ide.indPag = noIde.Elements(ns + "indPag").Value
            Ide.modNF = noIde.Elements(ns + "modNF").Value
            Ide.serie = noIde.Elements(ns + "serie").Value
            Ide.nNF = noIde.Elements(ns + "nNF").Value
            Ide.dEmi = noIde.Elements(ns + "dEmi").Value
            Ide.dSaiEnt = noIde.Elements(ns + "dSaiEnt").Value
            Ide.hSaiEnt = noIde.Elements(ns + "hSaiEnt").Value
            Ide.tpNF = noIde.Elements(ns + "tpNF").Value
            Ide.cMunFG = noIde.Elements(ns + "cMunFG").Value
            Ide.tpImp = noIde.Elements(ns + "tpImp").Value
            Ide.tpEmis = noIde.Elements(ns + "tpEmis").Value
            Ide.cDV = noIde.Elements(ns + "cDV").Value
            Ide.tpAmb = noIde.Elements(ns + "tpAmb").Value
            Ide.finNFe = noIde.Elements(ns + "finNFe").Value
            Ide.procEmi = noIde.Elements(ns + "procEmi").Value
            Ide.verProc = noIde.Elements(ns + "verProc").Value
        Next

        For Each noEmit In doc.Descendants(ns + "emit")
            Emit.CNPJ = noEmit.Elements(ns + "CNPJ").Value
            Emit.xNome = noEmit.Elements(ns + "xNome").Value
            Emit.xFant = noEmit.Elements(ns + "xFant").Value
            ' The address fields come from the enderEmit child, while IE and CRT are read
            ' afterwards from the emit node itself.
            For Each noEndereco In noEmit.Descendants(ns + "enderEmit")
                Emit.xLgr = noEndereco.Elements(ns + "xLgr").Value
                Emit.nro = noEndereco.Elements(ns + "nro").Value
                Emit.xCpl = noEndereco.Elements(ns + "xCpl").Value
                Emit.xBairro = noEndereco.Elements(ns + "xBairro").Value
                Emit.xMun = noEndereco.Elements(ns + "xMun").Value
                Emit.UF = noEndereco.Elements(ns + "UF").Value
                Emit.CEP = noEndereco.Elements(ns + "CEP").Value
                Emit.cPais = noEndereco.Elements(ns + "cPais").Value
                Emit.xPais = noEndereco.Elements(ns + "xPais").Value
            Next
            Emit.IE = noEmit.Elements(ns + "IE").Value
            Emit.CRT = noEmit.Elements(ns + "CRT").Value
        Next
        ' Each prod found under a det becomes a new ProdNF appended to Det.Prod, so the list holds
        ' one entry per product in document order.
        For Each noDet In doc.Descendants(ns + "det")
            For Each noProd In noDet.Descendants(ns + "prod")
                Dim produto As New DetNf.ProdNF
                produto.cProd = noProd.Elements(ns + "cProd").Value
                produto.cEAN = noProd.Elements(ns + "cEAN").Value
                produto.xProd = noProd.Elements(ns + "xProd").Value
                produto.NCM = noProd.Elements(ns + "NCM").Value
                produto.CFOP = noProd.Elements(ns + "CFOP").Value
                produto.qCom = noProd.Elements(ns + "qCom").Value
                produto.vUnCom = noProd.Elements(ns + "vUnCom").Value
                produto.vProd = noProd.Elements(ns + "vProd").Value
                produto.cEANTrib = noProd.Elements(ns + "cEANTrib").Value
                produto.uTrib = noProd.Elements(ns + "uTrib").Value
                produto.qTrib = noProd.Elements(ns + "qTrib").Value
                produto.vUnTrib = noProd.Elements(ns + "vUnTrib").Value
                produto.vFrete = noProd.Elements(ns + "vFrete").Value
                produto.indTot = noProd.Elements(ns + "indTot").Value
                produto.xPed = noProd.Elements(ns + "xPed").Value
                Det.Prod.Add(produto)
            Next
            ' Unlike products, the tax values go into the single shared Det.Imposto object. After
            ' the loop it therefore holds the taxes of the last det processed; for an invoice with
            ' items A and B, Imposto reflects B.
            For Each noImposto In noDet.Descendants(ns + "imposto")
                For Each noIcms In noImposto.Descendants(ns + "ICMS")
                    ' ICMS wraps one variant child group, so Elements.First steps into that group
                    ' before searching it for orig, CST, vICMS and motDesICMS; First throws if
                    ' ICMS has no child element.
                    Det.Imposto.ICMS.orig = noIcms.Elements.First.Descendants(ns + "orig").Value
                    Det.Imposto.ICMS.CST = noIcms.Elements.First.Descendants(ns + "CST").Value
                    Det.Imposto.ICMS.vICMS = noIcms.Elements.First.Descendants(ns + "vICMS").Value
                    Det.Imposto.ICMS.motDesICMS = noIcms.Elements.First.Descendants(ns + "motDesICMS").Value
                Next
                For Each noPis In noImposto.Descendants(ns + "PIS")
                    ' PIS and COFINS follow the same pattern as ICMS: the first child group is
                    ' entered, and only its CST is kept.
                    Det.Imposto.PIS.CST = noPis.Elements.First.Descendants(ns + "CST").Value
                Next
                For Each noCofins In noImposto.Descendants(ns + "COFINS")
                    Det.Imposto.COFINS.CST = noCofins.Elements.First.Descendants(ns + "CST").Value
                Next
            Next

        Next
        ' These fields are filled only if the file contains an infProt element; otherwise they
        ' stay Nothing.
        For Each noProt In doc.Descendants(ns + "infProt")
            infProtNFe.xMotivo = noProt.Elements(ns + "xMotivo").Value
            ' The cStat text is stored in the field named sCtat.
            infProtNFe.sCtat = noProt.Elements(ns + "cStat").Value
            infProtNFe.chNFe = noProt.Elements(ns + "chNFe").Value
        Next
    End Sub

    Public Class IdeNF
        Public cUF As String
        Public cNF As String
        Public natOp As String
        Public indPag As String
        Public modNF As String
        Public serie As String
        Public nNF As String
        Public dEmi As String
        Public dSaiEnt As String
        Public hSaiEnt As String
        Public tpNF As String
        Public cMunFG As String
        Public tpImp As String
        Public tpEmis As String
        Public cDV As String
        Public tpAmb As String
        Public finNFe As String
        Public procEmi As String
        Public verProc As String
    End Class

    Public Class EmitNF
        Public CNPJ As String
        Public xNome As String
        Public xFant As String
        Public enderEmit As String
        Public xLgr As String
        Public nro As String
        Public xCpl As String
        Public xBairro As String
        Public cMun As String
        Public xMun As String
        Public UF As String
        Public CEP As String
        Public cPais As String
        Public xPais As String
        Public IE As String
        Public CRT As String
    End Class

    Public Class infprot
        Public xMotivo As String
        Public sCtat As String
        Public chNFe As String
    End Class

    Public Class DetNf
        ''' <summary>
        ''' This list is never cleared, so it grows with every LoadXml call on the same NFe
        ''' instance.
        ''' </summary>
        Public Prod As New List(Of ProdNF)
        Public Imposto As New ImpostoNF
        Public Class ProdNF
            Public cProd As String
            Public cEAN As String
            Public xProd As String
            Public NCM As String
            Public CFOP As String
            Public uCom As String
            Public qCom As String
            Public vUnCom As String
            Public vProd As String
            Public cEANTrib As String
            Public uTrib As String
            Public qTrib As String
            Public vUnTrib As String
            Public vFrete As String
            Public indTot As String
            Public xPed As String
        End Class



        ''' <summary>
        ''' Holds one set of ICMS, COFINS and PIS values for the whole invoice, not one set per
        ''' product.
        ''' </summary>
        Public Class ImpostoNF
            Public ICMS As New impostoICMS
            Public COFINS As New impostoCOFINS
            Public PIS As New impostoPIS

            Public Class impostoICMS
                Public orig As String
                Public CST As String
                Public vICMS As String
                Public motDesICMS As String
            End Class

            Public Class impostoPIS
                Public CST As String
            End Class

            Public Class impostoCOFINS
                Public CST As String
            End Class
        End Class
    End Class
End Class
End Namespace
