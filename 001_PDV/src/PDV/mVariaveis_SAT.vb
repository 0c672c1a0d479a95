' Keeps six shared Decimal amounts as module fields, each starting at zero.
Namespace Pdv
Module mVariaveis_SAT

    Public Dinheiro_SAT As Decimal
    Public CartaoCredito_SAT As Decimal
    Public Cheque_SAT As Decimal
    Public Outros_SAT As Decimal
    Public CartãoDébito_SAT As Decimal
    Public Troco_SAT As Decimal

End Module
End Namespace
