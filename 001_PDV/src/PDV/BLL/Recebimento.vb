Imports System.Data.SqlClient

Namespace Pdv.BLL
    ''' <summary>
    ''' Title lookups forwarded to a per-instance DAO.Recebimento; results come back as Object.
    ''' </summary>
    Public Class Recebimento

        Dim DAORecebimento As New DAO.Recebimento
        ''' <summary>
        ''' The three number lookups take the client code as an Integer, then the number as text, in
        ''' that order.
        ''' </summary>
        Function ConsultarTítuloPorNúmero(CódigoDoCliente As Integer, NúmeroDoTítulo As String)
            Return DAORecebimento.ConsultarTítuloPorNúmero(CódigoDoCliente, NúmeroDoTítulo)
        End Function
        Function ConsultarTítuloPorNúmeroOrigem(CódigoDoCliente As Integer, NúmeroOrigem As String)
            Return DAORecebimento.ConsultarTítuloPorNúmeroOrigem(CódigoDoCliente, NúmeroOrigem)
        End Function
        Function ConsultarTítuloPorNúmerobanco(CódigoDoCliente As Integer, NúmeroBanco As String)
            Return DAORecebimento.ConsultarTítuloPorNúmerobanco(CódigoDoCliente, NúmeroBanco)
        End Function
        ''' <summary>
        ''' Emissão is a Date and no client code is given; forwards to the DAO's
        ''' ConsultarTituloPorEmissão.
        ''' </summary>
        Function ConsultarTítuloPorEmissao(emissão As Date)
            Return DAORecebimento.ConsultarTituloPorEmissão(emissão)
        End Function

    End Class
End Namespace
