' Wraps calls into the Bematech fiscal printer library: each routine calls one or more
' ModuloBematech functions, stores the return code in the shared Retorno and, in some routines,
' turns codes into message boxes. Redução Z asks for confirmation before touching the printer, the
' rate query shows its text in the main form, and the status check sets Mensagem from the
' pending-reduction flag before reporting printer error codes.
Namespace Pdv
Module modFunções_e_Ações_Bematech

    Sub LeituraX_Bematech()
        Retorno = ModuloBematech.Bematech_FI_LeituraX()

    End Sub
    ''' <summary>
    ''' Messages follow Retorno: 1 means success, 0 a communication error, and -4, -5 and -27 each
    ''' have their own text; any other value shows nothing.
    ''' </summary>
    Sub CancelarCupom_Bematech()

        Retorno = ModuloBematech.Bematech_FI_CancelaCupom()
        If Retorno = 1 Then
            MsgBox("Último Cupom Cancelado Com Sucesso!", MsgBoxStyle.Information, "Cupom Fiscal")
        ElseIf Retorno = 0 Then
            MsgBox("Erro de Comunicação, Verifique Sua Impressora!", MsgBoxStyle.Information, "Cupom Fiscal")
        ElseIf Retorno = -4 Then
            'Não encontrou o arquivo de Inicialização (bemafi32.ini)
            MsgBox("O Arquivo De Inicialização ""BemaFI32.ini"" Não Foi Encontrado No Diretório De Sistema Do Windows(System32)", MsgBoxStyle.Information, "Atenção!")
        ElseIf Retorno = -5 Then
            'Erro ao abrir porta de comunicação
            MsgBox("Erro ao Abrir a Porta de Comunicação", MsgBoxStyle.Information, "Atenção!")
        ElseIf Retorno = -27 Then
            MsgBox("Status da Impressora Diferente de 6,0,0 (ACK,ST1 e ST2)", MsgBoxStyle.Information, "Atenção!")
        End If

    End Sub

    Sub ReduçãoZ_Bematech()
        Dim resp As MsgBoxResult
        ' Answering No leaves before any printer call, so the fiscal closing only runs after an
        ' explicit Yes.
        resp = MsgBox("Atenção! Confirma Fechamento Fiscal?, Após Esta Operação Não Serao Impressos Cupom Para Este Dia ( Redução Z )", MsgBoxStyle.YesNo)
        If resp = MsgBoxResult.No Then Exit Sub
        Dim cRetorno As String = ""
        Dim cTamanho As String = ""
        Retorno = ModuloBematech.Bematech_FI_ReducaoZ(cRetorno, cTamanho)


    End Sub
    Sub Aliquotas_Bematech()

        ' The string is pre-filled with 79 spaces so the library has room to write the rates into
        ' it; the filled text is then copied to the product code box.
        Dim Valor As String = Space(79)
        Retorno = ModuloBematech.Bematech_FI_RetornoAliquotas(Valor)
        FrmPrincipal.TxtCódigoProduto.Text = Valor

    End Sub
    Sub LeituraMFD_Bematech()

    End Sub
    Sub ImprimindoCupomFical_Bematech()

    End Sub
    Sub AdicionandoCCF_Bematech()

    End Sub
    Sub VerificaStatusECF_Bematech()
        'VERIFICA STATUS DA ECF AO ABRIR CUPOM FISCAL. ESTA FUNÇÃO É COM A IMPRESSORA SEM PORTA SERIAL PROPRIO PARA USO DENTRO DO SAT.
        Dim CNF As String = Space(7)
        Retorno = ModuloBematech.Bematech_FI_NumeroCupom(CNF)
        ' This one-character buffer receives the pending flag: "0" sets Mensagem to PRODUÇÃO, "1"
        ' sets it to FAZER REDUÇÃO, and any other value leaves Mensagem as it was.
        Dim lStringReturn As String = Space(1)
        Retorno = ModuloBematech.Bematech_FI_VerificaZPendente(lStringReturn)
        Select Case lStringReturn
            Case "0" : Mensagem = "PRODUÇÃO"
            Case "1" : Mensagem = "FAZER REDUÇÃO"
        End Select

        'StatusImpressoraMFD
        Dim pbFlagStatus1 As Integer
        Dim pbFlagStatus2 As Integer
        Dim pwTamanho As Integer
        Dim pwErro As Integer
        Retorno = ModuloBematech.Bematech_FI_RetornoImpressoraMFD(pbFlagStatus1, pbFlagStatus2, pwTamanho, pwErro)
        ' Only a nonzero pwErro is reported; codes outside the listed cases pass without a
        ' message, and the routine ends either way.
        If pwErro <> 0 Then
            Select Case pwErro
                Case 1 : MsgBox("COMANDO INVÁLIDO", MsgBoxStyle.Critical)
                Case 7 : MsgBox("CUPOM FISCAL ABERTO", MsgBoxStyle.Critical)
                Case 8 : MsgBox("CUPOM FISCAL FECHADO", MsgBoxStyle.Critical)
                Case 14 : MsgBox("ALÍQUOTA NÃO PROGRAMADA", MsgBoxStyle.Critical)
                Case 60 : MsgBox("EM INTERVENÇÃO TÉCNICA", MsgBoxStyle.Critical)
                Case 63 : MsgBox("BLOQUEIO POR RZ", MsgBoxStyle.Critical)
                Case 66 : MsgBox("AGUARDANDO RZ", MsgBoxStyle.Critical)
                Case 145 : MsgBox("AGUARDANDO ACERTO DE RELÓGIO", MsgBoxStyle.Critical)
                Case 218 : MsgBox("CANCELAMENTO DE ACRÉSCIMO/DESCONTO NÃO PERMITIDO", MsgBoxStyle.Critical)
            End Select

            Exit Sub
        End If
    End Sub

End Module
End Namespace
