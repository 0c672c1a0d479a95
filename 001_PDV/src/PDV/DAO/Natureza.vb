' Loads one Natureza row, chosen by code or by description, and maps it to Model.Natureza.
' Consultar binds the value, reads only the first matching row and hands it to AtualizaCampos
' through the shared MyDR reader. AtualizaCampos turns the table's text flags into Booleans under
' two different conventions and fills defaults for nulls. The result is Nothing when no row
' matches or when an error occurs.
Imports System.Data.OleDb
Imports Pdv.Model
Namespace Pdv.DAO
Public Class Natureza
    Public Function ConsultarNaturezaPorCódigo(CódigoDaNatureza As String)
        MySql = "select * from Natureza where código= ?"

        Return Consultar(MySql, CódigoDaNatureza)

    End Function
    Public Function ConsultarNaturezaPorDescrição(DescriçãoDaNatureza As String)
        ' The description must equal the stored value. If several rows share it, only the first
        ' row read is used.
        MySql = "select * from Natureza where descrição= ?"


        Return Consultar(MySql, DescriçãoDaNatureza)

    End Function

    Private Function Consultar(ByVal mysql As String, ByVal ParamArray parametros() As Object)

        Conexao = New OleDbConnection(ConnectionString)
        cmd = New OleDbCommand(mysql, Conexao)
        For Each parametro As Object In parametros
            cmd.Parameters.AddWithValue("?", If(parametro, ""))
        Next

        Try
            cmd.Connection.Open()

            MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            ' Read is called only once, so only the first row is mapped. The query has no ORDER
            ' BY, so which of several duplicates is used is left to the database.
            If MyDR.Read() = True Then
                Return AtualizaCampos()
            End If

            Return Nothing

        Catch ex As System.Exception
            MsgBox("Erro: " & Err.Description)
            Return Nothing

        Finally
            ' Finally runs even after the Return inside Try, so the connection is closed only once
            ' the row has been mapped.
            If Conexao.State = ConnectionState.Open Then
                Conexao.Close()
            End If
        End Try
    End Function

    Private Function AtualizaCampos()

        Dim _natureza As New Model.Natureza

        ' código and descrição are copied without a DBNull check, so every Natureza row is
        ' expected to contain them.
        _natureza.Código = MyDR("código")
        _natureza.Descrição = MyDR("descrição")
        If IsDBNull(MyDR("EntrSaída")) Then
            _natureza.EntrSaída = "N"
        Else
            _natureza.EntrSaída = MyDR("EntrSaída")
        End If
        If IsDBNull(MyDR("IcmsSobreIPI")) Then
            _natureza.IcmsSobreIPI = "N"
        Else
            _natureza.IcmsSobreIPI = MyDR("IcmsSobreIPI")
        End If
        'Calcular IPI    S/N
        If IsDBNull(MyDR("CalcularIPI")) Then
            _natureza.CalcularIPI = "N"
        Else
            ' CalcularIPI and CalcularICMS are True only when the stored value is exactly "S". Any
            ' other stored value, such as "1", gives False.
            If MyDR("CalcularIPI") = "S" Then
                _natureza.CalcularIPI = True
            Else
                _natureza.CalcularIPI = False
            End If
        End If

        If IsDBNull(MyDR("CalcularICMS")) Then
            _natureza.CalcularIcms = "N"
        Else
            If MyDR("CalcularICMS") = "S" Then
                _natureza.CalcularIcms = True
            Else
                _natureza.CalcularIcms = False
            End If
        End If
        ' A null tax base becomes a Decimal 0.
        If IsDBNull(MyDR("BaseCálculoICMS")) Then
            _natureza.BaseCálculoIcms = CDec(0)
        Else
            _natureza.BaseCálculoIcms = MyDR("BaseCálculoIcms")
        End If

        If IsDBNull(MyDR("BaseCálculoIPI")) Then
            _natureza.BaseCálculoIPI = CDec(0)
        Else
            _natureza.BaseCálculoIPI = MyDR("BaseCálculoIPI")
        End If
        ' A null message becomes a single space rather than empty text.
        If IsDBNull(MyDR("Mensagem")) Then
            _natureza.Mensagem = " "
        Else
            _natureza.Mensagem = MyDR("Mensagem")
        End If
        If IsDBNull(MyDR("MensagemXX")) Then
            _natureza.MensagemXX = " "
        Else
            _natureza.MensagemXX = MyDR("MensagemXX")
        End If

        ' From here on the flags follow the opposite rule: only "0" gives False and any other
        ' value gives True. A stored "1" therefore makes calcularPis True, while the same value
        ' makes CalcularIPI above False. These flags have no DBNull check, so their columns must
        ' be filled.
        If MyDR("calcularIBPT") = "0" Then
            _natureza.calcularIBPT = False
        Else
            _natureza.calcularIBPT = True
        End If

        If MyDR("calcularPis") = "0" Then
            _natureza.calcularPis = False
        Else
            _natureza.calcularPis = True
        End If
        If MyDR("calcularcofins") = "0" Then
            _natureza.calcularCofins = False
        Else
            _natureza.calcularCofins = True
        End If
        If MyDR("CalcularICMSST") = "0" Then
            _natureza.CalcularICMSST = False
        Else
            _natureza.CalcularICMSST = True
        End If

        If MyDR("PermitirICMS") = "0" Then
            _natureza.PermitirICMS = False
        Else
            _natureza.PermitirICMS = True
        End If

        If MyDR("CalcularPartilhaICMS") = "0" Then
            _natureza.CalcularPartilhaICMS = False
        Else
            _natureza.CalcularPartilhaICMS = True
        End If

        If MyDR("ZonaFranca") = "0" Then
            _natureza.ZonaFranca = False
        Else
            _natureza.ZonaFranca = True
        End If

        If MyDR("mensagemdifal") = "0" Then
            _natureza.MensagemDifal = False
        Else
            _natureza.MensagemDifal = True

        End If

        If MyDR("NotaRefer") = "0" Then
            _natureza.NotaRefer = False
        Else
            _natureza.NotaRefer = True
        End If

        If MyDR("VerificarFaturar") = "0" Then
            _natureza.VerificarFaturar = False
        Else
            _natureza.VerificarFaturar = True
        End If

        If MyDR("VerificarFaturado") = "0" Then
            _natureza.VerificarFaturado = False
        Else
            _natureza.VerificarFaturado = True
        End If

        If MyDR("AtualizarNFeNoPedido") = "0" Then
            _natureza.AtualizarNFeNoPedido = False
        Else
            _natureza.AtualizarNFeNoPedido = True
        End If

        If MyDR("AtualizarEstoque") = "0" Then
            _natureza.AtualizarEstoque = False
        Else
            _natureza.AtualizarEstoque = True
        End If

        ' The last three flags add a DBNull check that defaults to False, and then apply the same
        ' "0" rule.
        If IsDBNull(MyDR("verificarClafiscalPro")) Then
            _natureza.VerificarClafiscalPro = False
        Else
            If MyDR("verificarClafiscalPro") = "0" Then
                _natureza.VerificarClafiscalPro = False
            Else
                _natureza.VerificarClafiscalPro = True
            End If
        End If

        If IsDBNull(MyDR("ListarRelatorios")) Then
            _natureza.ListarRelatorio = False
        Else
            If MyDR("ListarRelatorios") = "0" Then
                _natureza.ListarRelatorio = False
            Else
                _natureza.ListarRelatorio = True
            End If
        End If

        If IsDBNull(MyDR("SomenteNContribuinte")) Then
            _natureza.SomenteNContribuinte = False
        Else
            If MyDR("SomenteNContribuinte") = "0" Then
                _natureza.SomenteNContribuinte = False
            Else
                _natureza.SomenteNContribuinte = True
            End If
        End If
        Return _natureza

    End Function
End Class
End Namespace
