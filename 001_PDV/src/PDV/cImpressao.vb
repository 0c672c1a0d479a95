Namespace Pdv
''' <summary>
''' Fiscal receipt asked for after a payment while the SAT prints only on demand: the orders are
''' taken from the Caixa selection.
''' </summary>
Public Class cImpressao
    Public Sub BuscaDadosManual()
        Classe_ImpManual.Verifica_Metodo_Impressao_CFe()
    End Sub
End Class
End Namespace
