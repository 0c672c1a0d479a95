Namespace Pdv
Partial Class FrmPrincipal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each control is declared WithEvents so that handlers elsewhere in this partial class can
    ''' attach to it through Handles clauses, and Friend makes it reachable from any code in the
    ''' same assembly.
    ''' </summary>
    Friend WithEvents Label5 As Label
    Friend WithEvents TxtDescrição1 As TextBox
    Friend WithEvents TxtDescrição2 As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents txtComanda As TextBox
    ''' <summary>
    ''' Like every field here, this grid is Nothing until it is assigned, so touching it before then
    ''' throws a NullReferenceException.
    ''' </summary>
    Friend WithEvents DataGridViewItens As DataGridView
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TxtTotalPedido As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents lblOFFLIne As Label
    Friend WithEvents Label17 As Label
    ''' <summary>
    ''' Assigning a new object to a WithEvents field moves its Handles-bound handlers off the old
    ''' object and onto the new one.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ComplementoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LblServidor As Label
End Class
End Namespace
