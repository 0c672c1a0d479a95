' Checks the fiscal printer connection on a worker thread and shows the result through Label1 and
' an image. On the "1" code it waits briefly and closes the form; on any other code it waits
' longer and ends the application with End. Each mouse-click handler copies the whole TxtTotal
' text into one tender field and sets the other four to "0,00", so one payment method carries the
' full amount.
Imports System.Drawing
Imports MessagingToolkit.QRCode.Codec
Imports MessagingToolkit.QRCode.Codec.Data
Imports System.Threading
Namespace Pdv
Partial Public Class FrmRecebimento
    Inherits System.Windows.Forms.Form

    Sub ThreadDeConexaoECFBematech()
        Dim Imagem As New PictureBox
        ' The PictureBox is added through Invoke so the Controls collection is changed on the
        ' form's UI thread, not on this worker thread.
        Me.Invoke(New MethodInvoker(Sub() Me.Controls.Add(Imagem)))
        Label1.Text = "Iniciando Conexão Com a Impressora Fiscal..."
        retorno = Bematech_FI_AbrePortaSerial
        Label1.Text = "Verificando Impressora..."
        retorno = Bematech_FI_VerificaImpressoraLigada
        ' The return codes are compared as strings. "1" is the only code that lets the form close
        ' normally.
        If retorno = "1" Then
            Label1.Text = "Conexão Estabelecida!"
            Imagem.Size = New Size(250, 250)
            ' The image folder comes from the database path with "emp01.mdb" removed. For example,
            ' "C:\Caixa\emp01.mdb" becomes "C:\Caixa\Imagens\on.png".
            Imagem.Image = New Bitmap(Replace(CaixaModulo.BancoDeDados, "emp01.mdb", "") & "Imagens\on.png")
            ' The two-second pause keeps the success message and image on screen before Me.Close.
            System.Threading.Thread.Sleep(2000)
            Me.Close()
        ElseIf retorno = "0" Then
            Label1.Text = "Erro de Comunicação."
            Imagem.Size = New Size(250, 250)
            Imagem.Image = New Bitmap(Replace(CaixaModulo.BancoDeDados, "emp01.mdb", "") & "Imagens\off.png")
            ' After a four-second pause, End stops the whole application, so no code after this
            ' branch runs.
            System.Threading.Thread.Sleep(4000)
            End
        ElseIf retorno = "-4" Then
            Label1.Text = "O Arquivo de Inicialização BemaFI32.ini Não Foi Encontrado No Diretório De Sistema Do Windows"
            Imagem.Size = New Size(250, 250)
            Imagem.Image = New Bitmap(Replace(CaixaModulo.BancoDeDados, "emp01.mdb", "") & "Imagens\off.png")
            System.Threading.Thread.Sleep(4000)
            End
        ElseIf retorno = "-5" Then
            Label1.Text = "Erro ao Abrir a Porta de Comunicação."
            Imagem.Size = New Size(250, 250)
            Imagem.Image = New Bitmap(Replace(CaixaModulo.BancoDeDados, "emp01.mdb", "") & "Imagens\off.png")
            System.Threading.Thread.Sleep(4000)
            End
        ElseIf retorno = "-6" Then
            Label1.Text = "Impressora Desligada ou Cabo de Comunicação Desconectado."
            Imagem.Size = New Size(250, 250)
            Imagem.Image = New Bitmap(Replace(CaixaModulo.BancoDeDados, "emp01.mdb", "") & "Imagens\off.png")
            System.Threading.Thread.Sleep(4000)
            End
        Else
            ' Unlisted codes are put in front of the text, so the operator sees the raw value.
            Label1.Text = "" & retorno & "Erro Desconhecido"
            Imagem.Size = New Size(250, 250)
            Imagem.Image = New Bitmap(Replace(CaixaModulo.BancoDeDados, "emp01.mdb", "") & "Imagens\off.png")
            System.Threading.Thread.Sleep(4000)
            End
        End If
        ' This line is reached only from the "1" branch, since every other branch calls End first.
        Thread2.Abort()
    End Sub

    Private Sub Button4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Button4.KeyDown
    End Sub
  
    Private Sub TxtCheque_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The total is copied as text with no parsing. The zeros use a comma as the decimal
        ' separator to match the field format.
        TxtDinheiro.Text = "0,00"
        TxtCartãoCrédito.Text = "0,00"
        TxtCartãoDebito.Text = "0,00"
        TxtOutros.Text = "0,00"
        TxtCheque.Text = TxtTotal.Text
    End Sub

    Private Sub TxtDinheiro_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        TxtDinheiro.Text = TxtTotal.Text
        TxtCartãoCrédito.Text = "0,00"
        TxtCartãoDebito.Text = "0,00"
        TxtOutros.Text = "0,00"
        TxtCheque.Text = "0,00"
    End Sub

    Private Sub TxtCartãoDebito_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        TxtDinheiro.Text = "0,00"
        TxtCartãoCrédito.Text = "0,00"
        TxtCartãoDebito.Text = TxtTotal.Text
        TxtOutros.Text = "0,00"
        TxtCheque.Text = "0,00"
    End Sub

    Private Sub TxtCartãoCrédito_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        TxtDinheiro.Text = "0,00"
        TxtCartãoCrédito.Text = TxtTotal.Text
        TxtCartãoDebito.Text = "0,00"
        TxtOutros.Text = "0,00"
        TxtCheque.Text = "0,00"
    End Sub

    Private Sub TxtOutros_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TxtOutros.MouseClick
        TxtDinheiro.Text = "0,00"
        TxtCartãoCrédito.Text = "0,00"
        TxtCartãoDebito.Text = "0,00"
        TxtOutros.Text = TxtTotal.Text
        TxtCheque.Text = "0,00"
    End Sub

End Class
End Namespace
