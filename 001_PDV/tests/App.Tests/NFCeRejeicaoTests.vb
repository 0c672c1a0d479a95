Imports System.IO
Imports Pdv

' The rejected NFC-e: NFCe_Gerenciador through ACBrMonitor (stubs/ACBrMonitor, started by Verificar_ACBR).
<SobAvisos>
Public Class NFCeRejeicaoTests
    Shared Sub New()
        AbrirBancos()
        Dim programa = AppDomain.CurrentDomain.BaseDirectory.Replace(Path.Combine("tests", "App.Tests"), "src")
        EscreveIni("NotaFiscal", "PathAcBrNfeMonitor", Path.Combine(programa, "ACBrMonitor"))
        Executar(ConnectionStringEmpresa, "update empresa set cgc = '11222333000181', IEstadual = '111222333444', Endereço = 'RUA A', Numero = '10', Bairro = 'CENTRO', Cidade = 'SAO PAULO', Estado = 'SP', Cep = '01001000', Ibge = '3550308', Regime = '1' where código = 1")
        If CInt(Executar(ConnectionString, "select count(*) from Estados where Sigla = 'SP'")) = 0 Then
            Executar(ConnectionString, "insert into Estados (Sigla, Estado, Icms, AliqInterna, FCP, IEST, SitTributária) values ('SP', 'SAO PAULO', 18, 18, 0, '', '000')")
        End If
        Using New Avisos
            Verificar_ACBR()
        End Using
    End Sub

    ' The customer was registered with a CPF whose check digits are wrong and gave none at the till:
    ' the authorisation is refused (237), fatura and pedidos keep the reason, and the support is mailed.
    <Fact>
    Public Sub CPFInválidoDoCadastroÉRejeitado()
        Dim cliente = New Random().Next(100000, 999999)
        Executar(ConnectionString, "insert into clientes (codigoCliente, RazaoSocial, Pessoa, CgcCpf) values (?, 'MARIA DA SILVA', 'F', '123.456.789-00')", cliente)
        Executar(ConnectionString, "insert into Enderecos (CodCli, Codigo, Rua, Numero, Bairro, Cidade, CEP, Estado, CodMunicípio) values (?, 1, 'RUA C', '2', 'CENTRO', 'SAO PAULO', '01001000', 'SP', '3550308')", cliente)
        Dim número = CaixaSATTests.NovoPedido(cliente)
        NúmeroDoPedido = número : ws_cpf = "" : TipoEmissaoSAT = ""
        ' As an earlier NFC-e authorised in this run leaves it.
        Protocolo = "135260000000001"
        ' Bounded: with no reply from the monitor within 2 minutes, sai.txt is answered with an error.
        Dim prazo = Now.AddMinutes(2), sai = PathSaiNfe.Replace("\", "/")
        Dim avisos As List(Of String)
        Using vigia As New Threading.Timer(Sub(o) If Now > prazo AndAlso Not File.Exists(sai) Then File.WriteAllText(sai, "ERRO: sem resposta"), Nothing, 1000, 1000),
              janelas As New Avisos
            ACBrMonitorTests.MostrarGerenciador()
            avisos = janelas.Textos
        End Using
        Dim nota = CStr(Executar(ConnectionString, "select numnota from pedidos where número = ? and lançamento = 0", CInt(número)))
        ' 237 (or 204 when the monitor already authorised that key for another database).
        Assert.Matches("^(237|204)$", CStr(Executar(ConnectionString, "select Status from fatura where Número = ?", nota)).Trim)
        Assert.StartsWith("Rejeicao", CStr(Executar(ConnectionString, "select Motivo from pedidos where número = ? and lançamento = 0", CInt(número))))
        Assert.Equal("", CStr(Executar(ConnectionString, "select Protocolo from fatura where Número = ?", nota)).Trim)
        Assert.Contains(avisos, Function(a) a IsNot Nothing AndAlso a.StartsWith("Rejeição"))
    End Sub
End Class
