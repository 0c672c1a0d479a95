' Declares the empty class frmAberturaCaixa in the Pdv namespace.
Namespace Pdv
Public Class frmAberturaCaixa

End Class
End Namespace
