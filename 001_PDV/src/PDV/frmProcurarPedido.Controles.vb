Namespace Pdv
Partial Class frmProcurarPedido
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Order grid read by the handlers: cell 0 holds the order number, and the chave, Obs, Motivo
    ''' and valor columns decide reprinting, emission and deletion.
    ''' </summary>
    Friend WithEvents DataGridProcuraPed As GradePdv
    ''' <summary>
    ''' Clicking Label7 clears this class filter, hides ComboProcura and txtFiltroProcura and blanks
    ''' lblFiltro.
    ''' </summary>
    Friend WithEvents cboxFiltroClass As System.Windows.Forms.ComboBox
    Friend WithEvents txtFiltroProcura As System.Windows.Forms.TextBox
    Friend WithEvents lblFiltro As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTESTEE As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' When checked, the filter loads the orders grid. Emission through Button2 refuses to run
    ''' unless it is checked.
    ''' </summary>
    Friend WithEvents radioPedidos As System.Windows.Forms.RadioButton
    Friend WithEvents dtDataFinalFiltro As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' On reprint, its year and month name the SAT folder that is searched. Cash deletion compares
    ''' its date with the entry's date.
    ''' </summary>
    Friend WithEvents dtDataInicialFiltro As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' Runs the filter. Other handlers call PerformClick on it to reload the grid after a change.
    ''' </summary>
    Friend WithEvents BotãoFiltrar As System.Windows.Forms.Button
    ''' <summary>
    ''' Row limit for the filter. Empty or non-numeric text is replaced by 500 before loading.
    ''' </summary>
    Friend WithEvents ComboFiltro As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboProcura As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Clicking Label6 sets its index to -1, which clears the status filter.
    ''' </summary>
    Friend WithEvents ComboStatus As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    ''' <summary>
    ''' Item grid. Its data source is cleared each time the filter runs.
    ''' </summary>
    Friend WithEvents DataGridViewItens As GradePdv
    Friend WithEvents RadioResumo As System.Windows.Forms.RadioButton
    Friend WithEvents RadioProdutos As System.Windows.Forms.RadioButton
    Friend WithEvents BtnImprimir As System.Windows.Forms.Button
    Friend WithEvents RadioComandasAberto As System.Windows.Forms.RadioButton
    Friend WithEvents RadioPedidosRecebidos As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Reprints the SAT or NFC-e receipt of the selected order.
    ''' </summary>
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents radioDevolução As System.Windows.Forms.RadioButton
    Friend WithEvents RadioSAT As System.Windows.Forms.RadioButton
    Friend WithEvents LblRetira As System.Windows.Forms.Label
    Friend WithEvents LblSangria As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    ''' <summary>
    ''' Issues NFC-e or SAT for the selected order, or one by one when several rows are selected.
    ''' </summary>
    Friend WithEvents Button2 As System.Windows.Forms.Button
    ''' <summary>
    ''' Clears the shared order number before closing the form.
    ''' </summary>
    Friend WithEvents cmdSair As System.Windows.Forms.Button
    Friend WithEvents LblSdoCaixa As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
End Class
End Namespace
