Namespace Pdv
''' <summary>
''' Turns the result code of a refused SAT sale into a message for the operator.
''' </summary>
Public Class TratamentoException
    ''' <summary>
    ''' Trims the code before matching, so " 06001 " gets the same message as "06001". Trim turns
    ''' Nothing into an empty string, so a missing code also lands on the no-answer case rather than
    ''' on a refusal.
    ''' </summary>
    Public Shared Function ExceptionMessageValidate(ByVal Codigo As String) As String
        Select Case Trim(Codigo)
            Case "06001" : Return "Código de ativação inválido."
            Case "06002" : Return "SAT ainda não ativado."
            Case "06003" : Return "SAT não vinculado ao AC."
            Case "06004" : Return "Vinculação do AC não confere."
            Case "06005" : Return "Tamanho do CF-e-SAT superior a 1.500KB."
            Case "06006" : Return "SAT bloqueado pelo contribuinte."
            Case "06007" : Return "SAT bloqueado pela SEFAZ."
            Case "06008" : Return "SAT bloqueado por falta de comunicação."
            Case "06009" : Return "SAT bloqueado, código de ativação incorreto."
            Case "06010" : Return "Erro de validação do conteúdo."
            Case "06098" : Return "SAT em processamento. Tente novamente."
            Case "06099" : Return "Erro desconhecido na emissão."
            ' Reached for an empty code, a code of only spaces, or Nothing, since Trim leaves all
            ' of them empty.
            Case "" : Return "O SAT não respondeu à venda."
            ' Any code not listed above ends here with the trimmed code appended, e.g. "06011"
            ' gives "Venda rejeitada pelo SAT. Código: 06011".
            Case Else : Return "Venda rejeitada pelo SAT. Código: " & Trim(Codigo)
        End Select
    End Function
End Class
End Namespace
