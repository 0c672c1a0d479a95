' Updates the tax percentages on products from an IBPT table for the company's state, reports NCMs
' it could not resolve, and records the table's validity, version, key and source in the ini file.
' The form's Load handler awaits ImportarIBPT, which awaits ImportarIBPTOnLineAsync. That method
' contains no awaits, so the whole import runs on the UI thread, and the progress bar is kept
' alive with DoEvents. The code relies on module-level state shared with other code: Conexao, cmd,
' cmd2, MyDR, MySql and msg.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports Pdv
Imports System.IO

Namespace Pdv
Public Class FrmIBPT

    Private Sub ToolStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs)

    End Sub

    Private Sub ToolStripContainer1_ContentPanel_Load(sender As Object, e As EventArgs)

    End Sub

    Private Sub ProgressBar1_Click(sender As Object, e As EventArgs) Handles ProgressBar1.Click

    End Sub

    Public Async Function ImportarIBPTOnLineAsync() As Task
        Dim oEmpresa As New Pdv.BLL.Empresa
        Dim oEmpresabll As New Pdv.Model.Empresa
        ' Company code 1 supplies the state; its value is appended to "IBPT" to name the table
        ' queried for each NCM.
        oEmpresabll = oEmpresa.ConsultarEmpresaPorCódigo(1)

        Dim UFOK As Boolean = ValidaEstado(oEmpresabll.Estado.Trim)
        If UFOK = False Then
            MsgBox("Verificar estado no cadastro da empresa: " + oEmpresabll.Estado + ", Operação cancelada.", vbCritical)
            Me.Cursor = Cursors.Default
            Me.Close()
            Exit Function
        End If

        Dim oProdutos As New Pdv.BLL.Produtos
        Dim oNCM As New List(Of Pdv.Model.NCM)
        Dim iProduto As New Pdv.BLL.Produtos
        Dim pProduto As New List(Of Pdv.Model.Produtos)
        Dim NCMInvalido As New List(Of String)
        Dim NCMNaoCadastrado As New List(Of String)
        Dim chave, fonte As String
        Dim Validade As String
        Dim Versao As String

        oNCM = oProdutos.ConsultarQuantidadeNCM
        If oNCM Is Nothing Then
            MsgBox("Não foram encontrados produtos com NCM, verificar", vbCritical)
            Exit Function
        End If
        Dim totcont As Double = 0
        Dim valor_por_produto As Double
        Dim atualizados As Integer = 0

        ' Each NCM advances the bar by an equal share; for example, 8 NCMs give 12.5 per step.
        ' Summing doubles can drift slightly past 100, and a Value above Maximum throws, so the
        ' running total is capped.
        valor_por_produto = 100 / oNCM.Count
        Me.ProgressBar1.Maximum = 100
        Me.ProgressBar1.Minimum = 0
        Me.Cursor = Cursors.WaitCursor
        msg = ""
        Dim i As Integer

        Dim Strchave As String = ""
        Dim StrFonte As String = ""
        cmd2 = New OleDbCommand(MySql, Conexao)
        ' The product database connection stays open across the whole loop for every update and is
        ' closed after the report.
        If Conexao.State = ConnectionState.Closed Then Conexao.Open()
        For i = 0 To oNCM.Count - 1

            totcont = totcont + valor_por_produto
            If totcont > 100 Then
                totcont = 100
            End If
            Me.ProgressBar1.Value = CInt(totcont)

            ' Lets the form repaint the progress bar and process input while the loop blocks the
            ' UI thread.
            Application.DoEvents()

            Me.Refresh()
            Me.Show()

            If IsDBNull(oNCM(i).ncm) = True Then
                NCMInvalido.Add(oNCM(i).ncm)
            Else
                ' The state becomes part of the table name, while the trimmed NCM is passed as the
                ' parameter.
                MySql = "select descricao,NacionalFederal,ImportadosFederal,estadual,municipal,vigenciafim,chave,versao,fonte from IBPT" + oEmpresabll.Estado + " where codigo = ?"
                ' A fresh connection to the tax database is opened for each NCM; the Finally block
                ' closes it.
                ConexaoImposto = New OleDb.OleDbConnection(ConnectionStringImposto)
                If ConexaoImposto.State = ConnectionState.Closed Then ConexaoImposto.Open()
                cmd = New OleDbCommand(MySql, ConexaoImposto)
                cmd.Parameters.AddWithValue("?", oNCM(i).ncm.Trim)
                Try
                    MyDR = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                    If MyDR.Read Then

                        ' A matching row with a null estadual value is reported as not found
                        ' rather than updated.
                        If Not IsDBNull(MyDR("estadual")) Then
                            Try
                                ' In the SQL branch, percentages are divided by 100, rounded to
                                ' two decimals and given a dot separator. For example, estadual 18
                                ' and NacionalFederal 13.45 give 0.3145, which is stored as
                                ' "0.31". The other branch turns dots into commas before CDbl and
                                ' stores the unscaled sum as text.
                                If TipoBcoDados = "SQL" Then
                                    MySql = " update produtos set tributo='" + FormatNumber(CDbl(MyDR("estadual") / 100) + CDbl(MyDR("NacionalFederal") / 100), 2, , , ).Replace(",", ".")
                                    MySql = MySql + "',tributoST='" + FormatNumber(CDbl(MyDR("estadual") / 100) + CDbl(MyDR("ImportadosFederal") / 100), 2, , , ).Replace(",", ".") + "'  where ncm=?"
                                Else
                                    MySql = " update produtos set tributo='" + CStr(CDbl(Replace(MyDR("estadual"), ".", ",")) + CDbl(Replace(MyDR("NacionalFederal"), ".", ","))) + "',tributoST='" + CStr(CDbl(Replace(MyDR("estadual"), ".", ",")) + CDbl(Replace(MyDR("ImportadosFederal"), ".", ","))) + "'  where ncm=?"
                                End If
                                cmd2 = New OleDbCommand(MySql, Conexao)
                                cmd2.Parameters.AddWithValue("?", oNCM(i).ncm.Trim)
                                cmd2.ExecuteNonQuery()
                                ' Reorders a year-first VigenciaFim text into day/month/year by
                                ' character positions (9-10, 6-7, 1-4).
                                Validade = Mid(MyDR("VigenciaFim"), 9, 2) + "/" + Mid(MyDR("VigenciaFim"), 6, 2) + "/" + Mid(MyDR("VigenciaFim"), 1, 4)
                                ' These values are overwritten on each successful update, so the
                                ' ini file receives those of the last NCM processed.
                                Versao = CStr(MyDR("Versao"))
                                Strchave = CStr(MyDR("chave"))
                                StrFonte = CStr(MyDR("fonte"))
                                atualizados += 1
                            Catch exx As Exception
                                ' An update failure is shown for that NCM only; the loop continues
                                ' with the next one.
                                MsgBox("Erro Atualizando NCM: " + oNCM(i).ncm + " " + Err.Description)

                            End Try
                        Else
                            NCMNaoCadastrado.Add(oNCM(i).ncm)
                        End If
                    Else
                        NCMNaoCadastrado.Add(oNCM(i).ncm)
                    End If
                Catch ex As Exception
                    MsgBox("Erro Verificando Imposto IBPT. " + Err.Description)
                Finally
                    ' Closing the reader also closes ConexaoImposto because of
                    ' CommandBehavior.CloseConnection.
                    If MyDR IsNot Nothing Then MyDR.Close()
                    ConexaoImposto.Close()
                End Try
            End If
        Next i
        ' Each problem NCM is listed, followed by the code and description of every product using
        ' it, with a blank line between groups.
        If NCMInvalido.Count > 0 Then
            For i = 0 To NCMInvalido.Count - 1
                msg += "Verificar NCM Inválido: " + NCMInvalido(i) + Chr(13) + Chr(10)
                pProduto = iProduto.ConsultarProdutosPorNCM(NCMInvalido(i))
                If Not pProduto Is Nothing Then
                    For j = 0 To pProduto.Count - 1
                        msg += "código: " + pProduto(j).estoque_codigo + " - " + pProduto(j).estoque_descrição + Chr(13) + Chr(10)
                    Next j
                End If
                msg += " " + Chr(13) + Chr(10)
            Next
        End If
        If NCMNaoCadastrado.Count > 0 Then
            For i = 0 To NCMNaoCadastrado.Count - 1
                msg += "Verificar NCM não localizado no IBPT: " + NCMNaoCadastrado(i) + Chr(13) + Chr(10)
                pProduto = iProduto.ConsultarProdutosPorNCM(NCMNaoCadastrado(i).Trim)
                If Not pProduto Is Nothing Then
                    For j = 0 To pProduto.Count - 1
                        msg += "código: " + pProduto(j).estoque_codigo + " - " + pProduto(j).estoque_descrição + Chr(13) + Chr(10)
                    Next j
                End If
                msg += " " + Chr(13) + Chr(10)
            Next
        End If
        ' The ini entries change only when at least one NCM was updated, so earlier values
        ' otherwise remain.
        If atualizados > 0 Then
            EscreveIni("Produtos", "ValidadeIBPT", Validade)
            EscreveIni("Produtos", "VersaoIBPT", Versao)
            EscreveIni("Produtos", "chave", Strchave)
            EscreveIni("Produtos", "fonte", StrFonte)
        End If
        If Trim(msg) <> "" Then
            MsgBox("Operação Concluída, Valido até: " + Validade + ",foram atualizados " + CStr(atualizados) + " ncm's, Atenção! *** Verificar Inconsistências ***", vbCritical)
            If Not Directory.Exists(App_Path() + "\arquivos") Then
                Directory.CreateDirectory(App_Path() + "\arquivos")
            End If
            ' Today is converted to text and its slashes are replaced, so the date can form part
            ' of a file name.
            Dim arquivo2 As String = App_Path() + "\arquivos\IBPT-Inconsistências-" + Replace(Today, "/", "-") + ".txt"

            Dim FileWriter2 As StreamWriter = New StreamWriter(arquivo2)
            FileWriter2.Write(msg)
            FileWriter2.Flush()
            FileWriter2.Close()

            ' Opens the report with the program associated with .txt files.
            Process.Start(arquivo2)
        End If

        Conexao.Close()
        MyDR.Close()
        Me.Cursor = Cursors.Default
        Me.Close()

    End Function
    ''' <summary>
    ''' The form closes itself at the end of the import, or earlier when the state check fails.
    ''' </summary>
    Private Async Sub FrmIBPT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Await ImportarIBPT()
    End Sub
    Public Async Function ImportarIBPT() As Task
        Await ImportarIBPTOnLineAsync()
    End Function
End Class
End Namespace
