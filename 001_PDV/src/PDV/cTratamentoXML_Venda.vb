Imports System.Globalization
Namespace Pdv
''' <summary>
''' Checks the CF-e sale XML before it goes to the SAT, and reports through ErroXML and MsgErro
''' (one line per fault), so that a sale the device would refuse is not sent.
''' </summary>
Public Class cTratamentoXML_Venda

    ''' <summary>
    ''' Every fault is collected in Erros instead of stopping at the first, so the operator sees all
    ''' of them at once. Only an unparsable XML or a wrong root stops early with one message. Each
    ''' path sets both ErroXML and MsgErro, so a previous result never carries over.
    ''' </summary>
    Public Sub VerificaXML_Venda(ByVal XML_VENDA As String)
        Dim Erros As New List(Of String)
        Dim Doc As XDocument
        Try
            Doc = XDocument.Parse(XML_VENDA)
        Catch ex As Exception
            ErroXML = True
            MsgErro = "XML da venda inválido: " & ex.Message
            Exit Sub
        End Try

        ' FirstOrDefault gives Nothing when the root has no infCFe child, and the next test
        ' catches that.
        Dim infCFe As XElement = Doc.Root.<infCFe>.FirstOrDefault
        If Doc.Root.Name.LocalName <> "CFe" Or infCFe Is Nothing Then
            ErroXML = True
            MsgErro = "XML da venda sem as tags <CFe><infCFe>."
            Exit Sub
        End If

        ' Value of a missing element is Nothing, which SoDigitos reads as "", so a missing tag
        ' fails the length check. A formatted number with dots, slash or dash also fails, because
        ' only digits count.
        If Not SoDigitos(infCFe.<ide>.<CNPJ>.Value, 14) Then Erros.Add("CNPJ da Software House (ide) deve ter 14 dígitos.")
        If Trim(infCFe.<ide>.<signAC>.Value) = "" Then Erros.Add("Assinatura do AC (signAC) não informada.")
        If Not SoDigitos(infCFe.<ide>.<numeroCaixa>.Value, 3) Then Erros.Add("Número do caixa deve ter 3 dígitos.")
        If Not SoDigitos(infCFe.<emit>.<CNPJ>.Value, 14) Then Erros.Add("CNPJ do emitente deve ter 14 dígitos.")
        If Trim(infCFe.<emit>.<IE>.Value) = "" Then Erros.Add("Inscrição Estadual do emitente não informada.")
        ' The buyer is optional: each of CPF and CNPJ is checked only when its tag is present.
        Dim CPF As String = infCFe.<dest>.<CPF>.Value
        Dim CNPJ As String = infCFe.<dest>.<CNPJ>.Value
        If CPF IsNot Nothing AndAlso Not SoDigitos(CPF, 11) Then Erros.Add("CPF do destinatário deve ter 11 dígitos.")
        If CNPJ IsNot Nothing AndAlso Not SoDigitos(CNPJ, 14) Then Erros.Add("CNPJ do destinatário deve ter 14 dígitos.")

        Dim TotalItens As Decimal = 0
        If infCFe.<det>.Count = 0 Then Erros.Add("Venda sem itens.")
        For Each det As XElement In infCFe.<det>
            Dim item As String = "Item " & det.@nItem & ": "
            ' An item without prod is reported and skipped, so it adds nothing to TotalItens.
            Dim prod As XElement = det.<prod>.FirstOrDefault
            If prod Is Nothing Then
                Erros.Add(item & "sem a tag <prod>.")
                Continue For
            End If
            If Trim(prod.<cProd>.Value) = "" Then Erros.Add(item & "código do produto não informado.")
            If Trim(prod.<xProd>.Value) = "" Then Erros.Add(item & "descrição não informada.")
            If Not SoDigitos(prod.<CFOP>.Value, 4) Then Erros.Add(item & "CFOP deve ter 4 dígitos.")
            If Trim(prod.<uCom>.Value) = "" Then Erros.Add(item & "unidade comercial não informada.")
            ' Numero gives 0 for a missing or unreadable amount, so a missing qCom or vUnCom shows
            ' up as the "maior que zero" error.
            Dim qCom As Decimal = Numero(prod.<qCom>.Value)
            Dim vUnCom As Decimal = Numero(prod.<vUnCom>.Value)
            If qCom <= 0 Then Erros.Add(item & "quantidade deve ser maior que zero.")
            If vUnCom <= 0 Then Erros.Add(item & "valor unitário deve ser maior que zero.")
            ' The line total is rounded to 2 places before discount and other charges are applied.
            ' For example, qCom 3 and vUnCom 0.333 give 0.999, which rounds to 1.00; with vDesc
            ' 0.10 the item adds 0.90.
            TotalItens += Math.Round(qCom * vUnCom, 2) - Numero(prod.<vDesc>.Value) + Numero(prod.<vOutro>.Value)
        Next
        ' Applying the subtotal discount and surcharge turns the sum of items into the sale total
        ' that the payments must cover.
        TotalItens -= Numero(infCFe.<total>.<DescAcrEntr>.<vDescSubtot>.Value)
        TotalItens += Numero(infCFe.<total>.<DescAcrEntr>.<vAcresSubtot>.Value)

        Dim TotalPago As Decimal = 0
        If infCFe.<pgto>.<MP>.Count = 0 Then Erros.Add("Forma de pagamento não informada.")
        For Each MP As XElement In infCFe.<pgto>.<MP>
            If Not SoDigitos(MP.<cMP>.Value, 2) Then Erros.Add("Código da forma de pagamento (cMP) deve ter 2 dígitos.")
            If Numero(MP.<vMP>.Value) <= 0 Then Erros.Add("Valor da forma de pagamento " & MP.<cMP>.Value & " deve ser maior que zero.")
            ' Every vMP is summed even after it is reported as invalid, so a negative value also
            ' lowers TotalPago.
            TotalPago += Numero(MP.<vMP>.Value)
        Next
        ' Only underpayment is an error; paying more than the total passes. For example, a total
        ' of 10.00 paid with 5.00 + 4.99 gives 9.99, which is reported.
        If infCFe.<det>.Count > 0 And TotalPago < TotalItens Then
            Erros.Add("Valor pago (" & FormatNumber(TotalPago, 2) & ") menor que o total da venda (" & FormatNumber(TotalItens, 2) & ").")
        End If

        ' With no faults, MsgErro becomes an empty string.
        ErroXML = Erros.Count > 0
        MsgErro = String.Join(vbCrLf, Erros)
    End Sub

    ''' <summary>
    ''' The text is trimmed first, so surrounding spaces are accepted; the length must match
    ''' exactly.
    ''' </summary>
    Private Function SoDigitos(ByVal Texto As String, ByVal Tamanho As Integer) As Boolean
        Texto = Trim(If(Texto, ""))
        Return Texto.Length = Tamanho AndAlso Texto.All(Function(c) Char.IsDigit(c))
    End Function

    ''' <summary>
    ''' Amounts in the XML use a dot for decimals; a missing or unreadable tag counts as 0.
    ''' </summary>
    Private Function Numero(ByVal Texto As String) As Decimal
        Dim Valor As Decimal
        ' With InvariantCulture and NumberStyles.Number, a comma is read as a thousands separator,
        ' never as the decimal mark.
        If Decimal.TryParse(Trim(If(Texto, "")), NumberStyles.Number, CultureInfo.InvariantCulture, Valor) Then Return Valor
        Return 0
    End Function
End Class
End Namespace
