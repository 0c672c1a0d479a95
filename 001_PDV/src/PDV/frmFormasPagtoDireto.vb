Imports System.Data.OleDb

Namespace Pdv
Public Class frmFormasPagtoDireto
    Private Const SC_CLOSE = &HF060&
    Private Const MF_BYCOMMAND = &H0&
    ''' <summary>
    ''' GetSystemMenu with False returns the window's current system menu. Removing SC_CLOSE by
    ''' command disables the title-bar close button. The result is RemoveMenu's, nonzero on success.
    ''' </summary>
    Public Function RemoveXButton(ByVal iHWND As Integer) As Integer
        'Remove o botão de fechar da janela passada via parâmetro
        RemoveXButton = RemoveMenu(GetSystemMenu(iHWND, False), _
        SC_CLOSE, MF_BYCOMMAND)
    End Function

    Private Declare Function RemoveMenu Lib "user32" _
   (ByVal hMenu As Integer, ByVal nPosition As Integer, _
   ByVal wFlags As Integer) As Integer

    Private Declare Function GetSystemMenu Lib "user32" _
   (ByVal hwnd As Integer, ByVal bRevert As Integer) As Integer

    Private Sub InserePedidosNoCaixa()
        'Código lançamento está sendo definido pelo Desktop então ao mandar uma máquina para o caixa zerar esta var para proxima inscrição ficar ok
        Contador = 0
    End Sub
End Class
End Namespace
