' Builds a SAT cancellation XML for an order, submits it through CancelarUltimaVenda, and then
' records, reverses stock, prints and archives the result. GeraCancelamentoSAT first stores the
' order number and key. GerandoXMLCancelamento then writes the XML section by section to a
' temporary file through the shared objLogFile writer and reloads it as a string, which
' EnviaXMLCancel sends once the SAT database shows no earlier cancellation. The pipe-separated
' reply is kept in the shared PIPES array, and GravaCFeCancelado and GeraXMLCancelamentoRetorno
' read it directly, so they only make sense after an accepted reply. Each section writer appends
' to the open file, so they must run in order between the infCFe tags.
Imports System.Xml
Imports System.IO
Imports System.Data.OleDb
Imports System.Runtime.InteropServices


Namespace Pdv
Public Class classGeraCancelamentoSAT
    ''' <summary>
    ''' Holds the access key without the "CFe" prefix; the prefix is added wherever the key is sent
    ''' or written.
    ''' </summary>
    Public ChaveCFeCan As String
    ''' <summary>
    ''' Set while the dest section is built and later handed to the printing step, so it is only
    ''' meaningful after GerandoXMLCancelamento has run.
    ''' </summary>
    Public CpfCnpjCFeCan As String

    ''' <summary>
    ''' Both values go into fields before the XML is generated because the section writers read
    ''' ChaveCFeCan and the shared NumPedido rather than taking arguments; any exception, including
    ''' one rethrown from the dest section, ends here as a message box.
    ''' </summary>
    Public Sub GeraCancelamentoSAT(Num As String, Chave As String)
        Try
            NumPedido = Num
            ChaveCFeCan = Chave
            Call EnviaXMLCancel(Me.GerandoXMLCancelamento, NumPedido, Chave)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the nome column of the first matching order row, or an empty string when there is no
    ''' row, the value is null, or the read fails.
    ''' </summary>
    Function pegaCPFCNPFNoPedido(pedido As String) As String
        Conexao = New OleDbConnection(ConnectionString)
        Dim sql As String
        Dim dr1 As OleDbDataReader
        Dim doc As String = ""
        sql = "SELECT nome FROM pedidos WHERE número = ?"
        Try
            cmd = New OleDbCommand(sql, Conexao)
            cmd.Parameters.AddWithValue("?", pedido)
            cmd.Connection.Open()
            dr1 = cmd.ExecuteReader

            If dr1.Read Then
                If IsDBNull(dr1("nome")) = False Then
                    doc = dr1("nome")
                End If
            End If
        Catch ex As Exception
            MsgBox("Ocorreram Erros Durante Leitura do Pedido. " & Err.Description)
        Finally
            ' State 1 is ConnectionState.Open, so only an opened connection is closed.
            If Conexao.State = 1 Then
                Conexao.Close()
            End If
        End Try
        Return doc
    End Function
    ''' <summary>
    ''' The file is reloaded with XmlDocument, so anything written that is not well-formed makes
    ''' Load throw; the returned text is also kept in xmlCANCEL.
    ''' </summary>
    Function GerandoXMLCancelamento()

        objLogFile = File.CreateText(PastaSistema & "SAT" & "\xmlTempCancel.xml")
        XML = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & "?>"
        objLogFile.WriteLine(XML)
        XML = "<CFeCanc>"
        objLogFile.WriteLine(XML)
        ' For a key "123" this writes chCanc="CFe123".
        XML = "<infCFe chCanc=" & Chr(34) & "CFe" & ChaveCFeCan & Chr(34) & ">"
        objLogFile.WriteLine(XML)
        Call B_IdentificacaoDoCupomFiscalEletronico()
        Call C_IdentificacaoDoEmitenteDoCupomFiscaleletronico()
        Call E_IdentificacaoDoDestinatarioDoCupomFiscalEletronico()
        Call W_ValoresTotaisDoCFe()
        Call Z_InformacoesAdicionaisDoCFe()
        XML = "</infCFe>"
        objLogFile.WriteLine(XML)
        XML = "</CFeCanc>"
        objLogFile.WriteLine(XML)
        objLogFile.Flush()
        objLogFile.Close()

        ' Clears the shared XML buffer that every section writer reuses.
        XML = ""
        Dim xmlDoc As New XmlDocument()
        xmlDoc.Load(PastaSistema & "SAT" & "\xmlTempCancel.xml")
        xmlCANCEL = xmlDoc.InnerXml
        Return xmlCANCEL
    End Function
    Sub A_DadosDoCupomFiscalEletronico()
        XML = "<chCanc>" & ChaveCFeCan & "</chCanc>"
        objLogFile.WriteLine(XML)
    End Sub

    Sub B_IdentificacaoDoCupomFiscalEletronico()
        XML = "<ide>"
        objLogFile.WriteLine(XML)
        ' When modoSAT matches neither value, ide carries only numeroCaixa.
        If modoSAT = "Homologacao" Then
            XML = "<CNPJ>16716114000172</CNPJ>"
            objLogFile.WriteLine(XML)
            XML = "<signAC>SGR-SAT SISTEMA DE GESTAO E RETAGUARDA DO SAT</signAC>"
            objLogFile.WriteLine(XML)
        ElseIf modoSAT = "Producao" Then
            XML = "<CNPJ>11222333000181</CNPJ>"
            objLogFile.WriteLine(XML)
            XML = "<signAC>" & Fu_le_Meuini("SAT", "SignAC", 350) & "</signAC>"
            objLogFile.WriteLine(XML)
        End If
        ' Formatting 1 with "#000" gives "001".
        XML = "<numeroCaixa>" & Format(1D, "#000") & "</numeroCaixa>"
        objLogFile.WriteLine(XML)
        XML = "</ide>"
        objLogFile.WriteLine(XML)
    End Sub
    Sub C_IdentificacaoDoEmitenteDoCupomFiscaleletronico()
        XML = "<emit>"
        objLogFile.WriteLine(XML)
        XML = "</emit>"
        objLogFile.WriteLine(XML)
    End Sub
    ''' <summary>
    ''' Reads the order row with lançamento = 0, whereas stock reversal reads the rows where it is
    ''' not 0.
    ''' </summary>
    Sub E_IdentificacaoDoDestinatarioDoCupomFiscalEletronico()
        XML = "<dest>"
        objLogFile.WriteLine(XML)
        Sql = "select cliente, nome from pedidos where número = ? and lançamento = 0"
        Try
            Conexao = New OleDbConnection(ConnectionString)
            If Conexao.State = 0 Then
                Conexao.Open()
            End If
            cmd = New OleDbCommand(Sql, Conexao)
            cmd.Parameters.AddWithValue("?", NumPedido)
            MyDR = cmd.ExecuteReader
            If MyDR.Read Then
                ' A cliente of "0" means the document number is taken from the free-text nome
                ' column; otherwise it is looked up in clientes.
                If CStr(MyDR("cliente")) = "0" Then
                    If IsDBNull(MyDR("nome")) OrElse Trim(MyDR("nome")) = "" Then
                        CpfCnpjCFeCan = "Consumidor"
                    Else
                        CpfCnpjCFeCan = MyDR("nome")
                    End If
                    If CpfCnpjCFeCan <> "Consumidor" Then
                        ' Only dots and dashes are removed: "123.456.789-09" becomes 11 digits and
                        ' is written as CPF, while "12.345.678/0001-90" keeps its slash, has 15
                        ' characters and writes nothing, leaving dest empty.
                        CpfCnpjCFeCan = Replace(CpfCnpjCFeCan, ".", "").Replace("-", "")
                        If Len(CpfCnpjCFeCan) = 11 Then
                            XML = "<CPF>" & CpfCnpjCFeCan & "</CPF>"
                            objLogFile.WriteLine(XML)
                        ElseIf Len(CpfCnpjCFeCan) = 14 Then
                            XML = "<CNPJ>" & CpfCnpjCFeCan & "</CNPJ>"
                            objLogFile.WriteLine(XML)
                        End If
                    End If
                Else
                    ' Joins the order to its client and skips clients whose razaosocial is
                    ' "Consumidor".
                    Sql = "SELECT DISTINCT C.CgcCpf FROM clientes C, pedidos WHERE cliente = codigocliente And razaosocial <> 'Consumidor' And número = ?"
                    cmd = New OleDbCommand(Sql, Conexao)
                    cmd.Parameters.AddWithValue("?", NumPedido)
                    MyDR = cmd.ExecuteReader
                    If MyDR.Read Then
                        CpfCnpjCFeCan = MyDR("CgcCpf").ToString()
                        If CpfCnpjCFeCan <> Nothing Then
                            CpfCnpjCFeCan = Replace(CpfCnpjCFeCan, ".", "").Replace("-", "")
                            If Len(CpfCnpjCFeCan) = 11 Then
                                XML = "<CPF>" & CpfCnpjCFeCan & "</CPF>"
                                objLogFile.WriteLine(XML)
                            ElseIf Len(CpfCnpjCFeCan) = 14 Then
                                XML = "<CNPJ>" & CpfCnpjCFeCan & "</CNPJ>"
                                objLogFile.WriteLine(XML)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' The temporary file is closed before rethrowing so the writer is not left open; the
            ' caller shows the message.
            objLogFile.Close()
            Throw
        Finally
            If Conexao.State = 1 Then
                Conexao.Close()
            End If
            MyDR.Close()
        End Try
        XML = "</dest>"
        objLogFile.WriteLine(XML)
    End Sub

    Sub W_ValoresTotaisDoCFe()
        XML = "<total>"
        objLogFile.WriteLine(XML)
        XML = "</total>"
        objLogFile.WriteLine(XML)
    End Sub
    Sub Z_InformacoesAdicionaisDoCFe()
        XML = "<infAdic>"
        objLogFile.WriteLine(XML)
        XML = "</infAdic>"
        objLogFile.WriteLine(XML)
    End Sub
    Sub EnviaXMLCancel(XML_CANCEL As String, NumPededio As String, ChaveCFeCancel As String)
        ' Random.Next excludes the upper bound, so the session number is 1 to 999998, and 42 is
        ' sent as "000042".
        NumeroSessaoAleatorio = rnd.Next(1, 999999)
        Dim nSS = Format(NumeroSessaoAleatorio, "#000000")
        Sql = "SELECT nCFE FROM PedidosSAT where chave = ?"
        Dim Ncupom As Integer = 0
        Try

            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
            If ConexaoSAT.State = 0 Then
                ConexaoSAT.Open()
            End If
            cmd = New OleDbCommand(Sql, ConexaoSAT)
            cmd.Parameters.AddWithValue("?", ChaveCFeCancel)
            MyDR = cmd.ExecuteReader
            If MyDR.Read Then
                ' Ncupom stays 0 when the key is not in PedidosSAT, and that 0 is then used in the
                ' next lookup.
                Ncupom = MyDR("nCFE")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If ConexaoSAT.State = 1 Then
                ConexaoSAT.Close()
            End If
            MyDR.Close()
        End Try

        ' Flag '2' is the value GravaCFeCancelado inserts for cancellations, so a match means this
        ' order and coupon were already cancelled.
        Sql = "select Pedido, Flag from PedidosSAT where Pedido = ? and flag = '2' and nCFE = ?"
        Try
            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
            If ConexaoSAT.State = 0 Then
                ConexaoSAT.Open()
            End If
            cmd = New OleDbCommand(Sql, ConexaoSAT)
            cmd.Parameters.AddWithValue("?", NumPedido)
            cmd.Parameters.AddWithValue("?", Ncupom)
            MyDR = cmd.ExecuteReader
            If MyDR.Read Then
                MsgBox("Pedido Já Cancelado!", vbCritical, "Atenção")
                ' Leaving here still runs the Finally block, which closes the connection and
                ' reader, and the device is never called.
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If ConexaoSAT.State = 1 Then
                ConexaoSAT.Close()
            End If
            MyDR.Close()
        End Try
        Retorno = FuncaoSAT.CancelarUltimaVenda(nSS, SenhaSAT, "CFe" & ChaveCFeCancel, XML_CANCEL)
        ' The device returns a pointer to an ANSI string whose fields are separated by "|".
        PIPES = Split(Marshal.PtrToStringAnsi(Retorno), "|")
        If PIPES.Length > 3 Then
            ' Repairs accented words whose UTF-8 bytes were read as ANSI characters, so the stored
            ' and printed message reads correctly.
            PIPES(3) = Replace(PIPES(3), "validaÃ§Ã£o", "validação").Replace("conteÃºdo", "conteúdo").Replace("emissÃ£o", "emissão").Replace("Ã©", "é")
        End If
        ' More than six fields counts as an accepted cancellation; PIPES(8) loses its "CFe" prefix
        ' so the bare key can be stored and used as the file name.
        If PIPES.Length > 6 Then
            log(Now & " Cancelamento Cupom SAT, Pedido: " & NumPedido, App_Path() + "LOGPDV.dat")
            PIPES(8) = Replace(PIPES(8), "CFe", "")
            Call GravaCFeCancelado(NumPedido)
            ' Stock is reversed only when BaixaEstoqueCaixa is "S".
            If BaixaEstoqueCaixa = "S" Then
                Call EstornaEstoque(NumPedido)
            End If
            ImpressaoCupomCancelado(NumPededio, PIPES, CpfCnpjCFeCan, ChaveCFeCancel)
            GeraXMLCancelamentoRetorno()
        ElseIf PIPES.Length = 3 Then
            RetornoEx = Marshal.PtrToStringAnsi(Retorno)
            frmSATExplore.rtxtRetorno.Text = Replace(RetornoEx, "RejeiÃ§Ã£o", "Rejeição").Replace("nÃ£o", "não").Replace("validaÃ§Ã£o", "validação").Replace("conteÃºdo", "conteúdo")
            log(Now & " Rejeição no Cancelameto do Cupom SAT, Pedido: " & NumPedido, App_Path() + "LOGPDV.dat")
            log(Now & Space(1) & frmSATExplore.rtxtRetorno.Text & " - " & NumPedido, (App_Path() + "logRetornoSAT.dat"))
        Else
            RetornoEx = Marshal.PtrToStringAnsi(Retorno)
            frmSATExplore.rtxtRetorno.Text = Replace(RetornoEx, "RejeiÃ§Ã£o", "Rejeição").Replace("nÃ£o", "não").Replace("validaÃ§Ã£o", "validação").Replace("conteÃºdo", "conteúdo").Replace("emissÃ£o", "emissão").Replace("Ã©", "é")
            MsgBox(Replace(If(PIPES.Length > 3, PIPES(3), RetornoEx), "RejeiÃ§Ã£o", "Rejeição").Replace("nÃ£o", "não").Replace("destinatÃ¡rio", "Destinatário").Replace("emissÃ£o", "emissão").Replace("Ã©", "é"), vbCritical, "Atenção!")
            log(Now & " Rejeição no Cancelameto do Cupom SAT, Pedido: " & NumPedido, App_Path() + "LOGPDV.dat")
            log(Now & Space(1) & frmSATExplore.rtxtRetorno.Text & " - " & NumPedido, (App_Path() + "logRetornoSAT.dat"))
        End If
    End Sub


    ''' <summary>
    ''' Uses three separate connections in turn: next counter, coupon number, then the insert.
    ''' </summary>
    Sub GravaCFeCancelado(NumPedido As String)
        Dim contador As String = ""
        ' The new row's Contador is the largest existing value plus one.
        Sql = "select max(contador) +1 as UltLanç from PedidosSAT "
        Try
            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
            If ConexaoSAT.State = 0 Then
                ConexaoSAT.Open()
            End If
            cmd = New OleDbCommand(Sql, ConexaoSAT)
            MyDR = cmd.ExecuteReader
            If MyDR.Read Then
                contador = MyDR("UltLanç")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If ConexaoSAT.State = 1 Then
                ConexaoSAT.Close()
            End If
            MyDR.Close()
        End Try

        ' Looks the coupon number up by the ChaveCFeCan field, not by the method argument.
        Sql = "select nCFe from PedidosSat where Chave = ?"
        Dim Ncupom As Integer = 0
        Try
            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
            If ConexaoSAT.State = 0 Then
                ConexaoSAT.Open()
            End If
            cmd = New OleDbCommand(Sql, ConexaoSAT)
            cmd.Parameters.AddWithValue("?", ChaveCFeCan)
            MyDR = cmd.ExecuteReader
            If MyDR.Read Then
                Ncupom = MyDR("nCFE")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If ConexaoSAT.State = 1 Then
                ConexaoSAT.Close()
            End If
            MyDR.Close()
        End Try

        Sql = "Insert Into PedidosSAT(Pedido,Contador,Data,Hora,Flag,Motivo,Chave,nCFE) "
        PIPES(3) = Replace(PIPES(3), "conteÃºdo", "conteúdo")
        Sql = Sql & "values(?,?,?,?,"

        ' The literal '2' fills Flag, marking the row as a cancellation for the check in
        ' EnviaXMLCancel.
        Sql = Sql & " '2',?,?,?)"
        Try
            ConexaoSAT = New OleDbConnection(ConnectionStringSAT)
            If ConexaoSAT.State = 0 Then
                ConexaoSAT.Open()
            End If
            cmd = New OleDbCommand(Sql, ConexaoSAT)
            cmd.Parameters.AddWithValue("?", NumPedido)
            cmd.Parameters.AddWithValue("?", contador)
            cmd.Parameters.AddWithValue("?", Date.Today)
            cmd.Parameters.AddWithValue("?", CStr(TimeOfDay))
            ' Motivo keeps only the first 28 characters of the reply message.
            cmd.Parameters.AddWithValue("?", Mid(PIPES(3), 1, 28))
            cmd.Parameters.AddWithValue("?", PIPES(8))
            cmd.Parameters.AddWithValue("?", Ncupom)
            cmd.ExecuteNonQuery()
            log(Now & " Grava Pedido Cancelado no banco SAT, Pedido: " & NumPedido, App_Path() + "LOGPDV.dat")

        Catch ex As Exception
            MsgBox(ex.Message)
            log(Now & " Erro ao Grava Pedido Cancelado no banco SAT, Pedido: " & NumPedido, App_Path() + "LOGPDV.dat")
        Finally
            If ConexaoSAT.State = 1 Then
                ConexaoSAT.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Reopens the shared Conexao, then for each item row subtracts its qte from the product's
    ''' saídas; for example, an item with qte 3 lowers saídas by 3.
    ''' </summary>
    Private Sub EstornaEstoque(numPedido As String)
        If Conexao.State = 0 Then
            Conexao.Open()
        End If
        Sql = "SELECT produto,qte FROM Pedidos WHERE número = ? and lançamento <> 0 "
        Try
            cmd = New OleDbCommand(Sql, Conexao)
            cmd.Parameters.AddWithValue("?", numPedido)
            Dim leitor As OleDbDataReader = cmd.ExecuteReader
            Do While leitor.Read
                Sql = "update produtos set saídas = saídas - ? where estoque_codigo = ?"
                ' Reassigning cmd inside the loop does not affect leitor, which keeps reading the
                ' rows from the first query.
                cmd = New OleDbCommand(Sql, Conexao)
                cmd.Parameters.AddWithValue("?", leitor.Item("qte"))
                cmd.Parameters.AddWithValue("?", CStr(leitor.Item("produto")))
                cmd.ExecuteNonQuery()
            Loop
        Catch ex As Exception
            MsgBox(ex.Message, vbCritical, "Erro ao Estornar Estoque")
        End Try
        If Conexao.State = ConnectionState.Open Then
            Conexao.Close()
        End If
    End Sub

    ''' <summary>
    ''' Logs the start of printing and hands the reply fields, document number and key to
    ''' classImpressaoCancelamentoSAT.
    ''' </summary>
    Sub ImpressaoCupomCancelado(NumeroPedido As String, Pipes() As String, CpfCnpjCFeCan As String, ChaveCFeCancel As String)
        log(Now & " Inicia Impressão do Cupom SAT, Pedido: " & NumeroPedido, App_Path() + "LOGPDV.dat")
        Dim impressaoCanSat As New classImpressaoCancelamentoSAT
        impressaoCanSat.ParametrosImpressao(NumeroPedido, Pipes, CpfCnpjCFeCan, ChaveCFeCancel)
    End Sub

    Sub GeraXMLCancelamentoRetorno()
        ' Returned XML files are grouped in a month folder named with a two-digit month, a dash
        ' and the year; month 3 gives "03-" followed by the year.
        If Not Directory.Exists(PastaSistema & "SAT/Canceladas/" & Format(Date.Today.Month, "#00") & "-" & Date.Today.Year) Then
            Directory.CreateDirectory(PastaSistema & "SAT/Canceladas/" & Format(Date.Today.Month, "#00") & "-" & Date.Today.Year)
        End If
        objLogFile = File.CreateText(PastaSistema & "SAT\Canceladas\" & Format(Date.Today.Month, "#00") & "-" & Date.Today.Year & "\CFe" & PIPES(8) & ".xml")
        ' Field 6 of the reply is Base64 text; it is decoded as UTF-8 and written unchanged to CFe
        ' plus the key with ".xml".
        XML = System.Text.Encoding.UTF8.GetString(System.Convert.FromBase64String(PIPES(6))).ToString
        objLogFile.WriteLine(XML)
        objLogFile.Flush()
        objLogFile.Close()
        log(Now & " Gerou XML de Retorno de Cancelamento, Pedido", App_Path() + "LOGPDV.dat")
    End Sub

End Class
End Namespace
