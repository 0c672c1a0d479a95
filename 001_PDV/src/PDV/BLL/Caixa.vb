Imports System.Data.SqlClient

Namespace Pdv.BLL

    ''' <summary>
    ''' Pass-through layer over DAO.Caixa: every method hands its arguments unchanged, in the same
    ''' order, to the DAO method of matching name and returns that result as Object, since no return
    ''' types are declared.
    ''' </summary>
    Public Class Caixa

        ''' <summary>
        ''' Private, created once per Caixa instance when it is constructed, and shared by all its
        ''' queries.
        ''' </summary>
        Dim DAOCaixa As New DAO.Caixa
        Function ConsultarcaixaPorData(data As String)
            Return DAOCaixa.ConsultarCaixaPorData(data)
        End Function
        Function ConsultarcaixaPorDataOperador(data As String, operador As String)
            Return DAOCaixa.ConsultarCaixaPorDataOperador(data, operador)
        End Function

        Function ConsultarcaixaPorDocumento(Documento As String)
            Return DAOCaixa.ConsultarCaixaPorDocumento(Documento)
        End Function

        Function ConsultarcaixaPorDocumentoRecebimento(Documento As String, recebimento As String, data As String)
            Return DAOCaixa.ConsultarCaixaPorDocumentoRecebimento(Documento, recebimento, data)
        End Function

        ''' <summary>
        ''' Unlike the other lookups here, the date arrives as a Date rather than as text.
        ''' </summary>
        Function ConsultarCaixaPorLote(Data As Date)
            Return DAOCaixa.ConsultarCaixaPorLote(Data)
        End Function

        Function ConsultarCaixaPorRecebimento(Data As String)
            Return DAOCaixa.ConsultarCaixaPorRecebimento(Data)
        End Function

        Function ConsultarCaixaPorRecebimentoOperador(Data As String, operador As String)
            Return DAOCaixa.ConsultarCaixaPorRecebimentoOperador(Data, operador)
        End Function

        ''' <summary>
        ''' Takes no arguments and forwards none.
        ''' </summary>
        Function ConsultarCaixaPorLançamento()
            Return DAOCaixa.ConsultarCaixaPorLançamento()
        End Function
        Function ConsultarCaixaPorNúmeroLançamento(Lançamento As Double)
            Return DAOCaixa.ConsultarCaixaPorNúmeroLançamento(Lançamento)
        End Function

    End Class


End Namespace
