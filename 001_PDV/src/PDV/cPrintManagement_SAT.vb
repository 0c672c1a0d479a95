' Loads, lists and saves the default printer for SAT receipts. DefaultPrintReport reads the
' ImpPadraoSAT key into the DefaultPrintReport_SAT global and fills the config combo with the
' installed printers. When no printer is stored, it switches to the SAT tab and opens the list so
' the user can pick one. SelecionaImpressora writes the chosen entry back to the INI file.
Namespace Pdv
Public Class cPrintManagement_SAT

    Public Sub DefaultPrintReport()

        DefaultPrintReport_SAT = Fu_le_Meuini("SAT", "ImpPadraoSAT", 50)

        ' With no stored printer, the method fills the list and exits without touching the label.
        If DefaultPrintReport_SAT = "" Then

            frmConfigCaixa.tabControl.SelectedTab = frmConfigCaixa.tbSAT

            ObtemListaDeImpressoras()

            MsgBox("Por Favor, Selecione uma impressora para realizar a impressão do cupom SAT", vbInformation, "Atenção!")

            frmConfigCaixa.cboxImpPadraoSAT.DroppedDown = True
            Exit Sub
        End If

        ' Se já existir Uma Impressora Cadastrada Deve Ser Carregada Nos TextBox
        frmConfigCaixa.cboxImpPadraoSAT.Text = DefaultPrintReport_SAT
        frmConfigCaixa.lblImpSATDefault.Text = DefaultPrintReport_SAT

        ObtemListaDeImpressoras()

    End Sub

    Public Sub ObtemListaDeImpressoras()
        Dim printsetting As New System.Drawing.Printing.PageSettings
        Dim Settings As System.Drawing.Printing.PrinterSettings.StringCollection
        Dim x As Integer

        Settings = printsetting.PrinterSettings.InstalledPrinters
        ' Clearing first keeps repeated calls from adding duplicate entries.
        frmConfigCaixa.cboxImpPadraoSAT.Items.Clear()

        For x = 0 To Settings.Count - 1
            frmConfigCaixa.cboxImpPadraoSAT.Items.Add(Settings(x))
        Next

    End Sub

    ''' <summary>
    ''' The parameter is untyped, so SelectedIndex and SelectedItem are resolved at run time. Any
    ''' list-style control passed in works.
    ''' </summary>
    Public Sub SelecionaImpressora(ByVal ImpressoraSelecionada)
        ' An index of -1 means nothing is selected, so nothing is saved.
        If ImpressoraSelecionada.SelectedIndex <> -1 Then
            Dim ps As New Printing.PageSettings
            ps.PrinterSettings.PrinterName = ImpressoraSelecionada.SelectedItem
            frmConfigCaixa.lblImpSATDefault.Text = ImpressoraSelecionada.SelectedItem
            WritePrivateProfileString("SAT", "ImpPadraoSAT", ImpressoraSelecionada.SelectedItem, ArquivoIni)
        Else
            MessageBox.Show("Você deve selecionar uma impressora!", "Selecione uma impressora", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

End Class
End Namespace
