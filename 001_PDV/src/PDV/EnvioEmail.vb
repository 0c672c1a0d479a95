' Form that prepares a receipt email for a sale. Callers must fill TxtNúmeroOrçamento and txtemail
' before it loads. Load reads company 1 and picks an NFC-e or SAT subject from the
' PDV/UtilizarNFCe setting. It also copies the customer address and builds an HTML body. The send
' button checks the fields and passes them, with ModuloGeral.nomearquivoPdf, to Email.EnviaEmail.
Namespace Pdv
Public Class EnvioEmail
    ''' <summary>
    ''' Holds the company record read on load, whose m value goes into the subject and the
    ''' signature.
    ''' </summary>
    Dim Empresas As New Model.Empresa
    Dim OEmpresas As New Pdv.BLL.Empresa
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles btSair.Click

        Me.Close()

    End Sub

    Private Sub btLimpar_Click(sender As Object, e As EventArgs) Handles btLimpar.Click
        txtDestino.Text = ""
        txtAssunto.Text = ""
        TxtMensagem.Text = ""

    End Sub

    Private Sub btnEnvia_Click(sender As Object, e As EventArgs) Handles btnEnvia.Click

        ' Or evaluates every test. The number field is not trimmed, so a value of only spaces
        ' passes.
        If Trim(txtDestino.Text) = "" Or Trim(txtAssunto.Text) = "" Or Trim(TxtMensagem.Text) = "" Or TxtNúmeroOrçamento.Text = "" Then

            MsgBox("Favor Preencher Todos os Campos.", MsgBoxStyle.Critical)
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor

        Dim Email As New Email

        ' The PDF path is passed in both attachment arguments, and EnviaEmail attaches only
        ' AnexoPDF. Its result is not checked here, since errors are shown inside Email.
        Call Email.EnviaEmail(Trim(txtDestino.Text), Trim(txtAssunto.Text), Trim(TxtMensagem.Text),
                              ModuloGeral.nomearquivoPdf, ModuloGeral.nomearquivoPdf,
                              TxtNúmeroOrçamento.Text)

        Cursor = Cursors.Default
    End Sub

    Private Sub EnvioEmail_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        Empresas = OEmpresas.ConsultarEmpresaPorCódigo(1)

        ' Without a company record, the subject and body stay blank.
        If Empresas Is Nothing Then
            MsgBox("Erro Verificando Empresas.")
            Exit Sub
        End If

        ' Only "S" gives the NFC-e subject; any other value gives SAT.
        If Trim(CaixaModulo.Fu_le_Meuini("PDV", "UtilizarNFCe", 10)) = "S" Then
            txtAssunto.Text = "Cupom Fiscal - NFC-e  Nº " & TxtNúmeroOrçamento.Text & " Ref a sua compra em " & Empresas.m
        Else
            txtAssunto.Text = "Cupom Fiscal - SAT  Nº " & TxtNúmeroOrçamento.Text & " Ref a sua compra em " & Empresas.m
        End If
        txtDestino.Text = txtemail.Text

        ' Lines end in <br/> because EnviaEmail sends the body as HTML. vbCrLf only breaks lines
        ' in the text box.
        TxtMensagem.Text = "Prezado cliente, <br/>" + vbCrLf
        TxtMensagem.Text = TxtMensagem.Text + " <br/>" + vbCrLf
        TxtMensagem.Text = TxtMensagem.Text + "Segue Anexo, Cupom Fiscal referente a sua compra em nosso estabelecimento<br/>" + vbCrLf

        TxtMensagem.Text = TxtMensagem.Text + " <br/>" + vbCrLf
        TxtMensagem.Text = TxtMensagem.Text + " <br/>" + vbCrLf
        TxtMensagem.Text = TxtMensagem.Text + " <br/>" + vbCrLf
        TxtMensagem.Text = TxtMensagem.Text + "Atenciosamente<br/>" + vbCrLf
        TxtMensagem.Text = TxtMensagem.Text + Empresas.m + "<br/>" + vbCrLf

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'configurar


    End Sub

End Class
End Namespace
