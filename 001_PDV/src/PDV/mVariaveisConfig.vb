' Keeps printing and SAT settings in public module fields, so all code in the Pdv namespace shares
' one copy without qualifying the module name.
Namespace Pdv
Module mVariaveisConfig

    Public ImpressaoManualCFe As String
    Public ImprimeCodBarras As String
    Public PerguntarImprimirCFe As String
    Public ImpressoraFiscalUtl As String
    Public SelecionarImpressora As String
    Public VisualizaPedido As String
    Public PerguntarImprimirNaoFiscal As String
    Public ImpressaoNaoFiscalDireta As String
    Public Cab1 As String
    Public Cab2 As String
    Public Cab3 As String
    Public Cab4 As String
    Public Cab5 As String

    '//=== Configuração SAT  ===
    Public SATEcfAtivo As String
    Public ModuloSATutl As String
    Public VisualizaCupomSAT As String
    Public ImpressaoAutoSAT As String
    Public BaixaEstoqueCaixa As String
    ''' <summary>
    ''' Stored as text like the other settings, so any numeric use needs a conversion.
    ''' </summary>
    Public TotalLinhasGrid As String
    Public TempoAtualizaPedidos As String
    Public MostraBaixados As String
End Module
End Namespace
