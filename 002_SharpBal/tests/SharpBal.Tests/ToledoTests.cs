using System.Threading.Tasks;
using SharpBal;
using SharpBal.Devices.Toledo;
using Xunit;

public class ToledoTests
{
    [Theory]
    [InlineData("\u000201.500\u0003", 1.5)]
    [InlineData("xx\u000201500\r", 1.5)]
    [InlineData("\u0002015000\u0003", 0)]
    [InlineData("\u0002IIIII\u0003", 0)]
    public void DataReceivedTakesFiveDigitsAmongDotsAfterStx(string quadro, double esperado)
    {
        using (var par = new ParDePty())
        {
            // Under Mono, the handler's closing ReadExisting waits out Timeout when nothing is left to read.
            var toledo = new ToledoDevice { Porta = par.Porta, Timeout = 300 };
            toledo.Ativar();
            par.Escala.Write(quadro);
            toledo.OnDataReceived(toledo.GetSerialPort(), null);
            Assert.Equal((decimal)esperado, toledo.UltimoPesoLido);
            toledo.Desativar();
        }
    }

    [Fact]
    public async Task LerPesoSendsEnqAndReturnsTheWeightOfTheReply()
    {
        using (var par = new ParDePty())
        {
            var toledo = new ToledoDevice { Porta = par.Porta, Timeout = 3000 };
            toledo.Ativar();
            // An empty scale's zero is a reading too, not a timeout.
            foreach (var (quadro, peso) in new[] { ("\u000201.500\u0003", 1.5m), ("\u000200.000\u0003", 0m) })
            {
                var leitura = Task.Run(() => toledo.LerPeso());
                Assert.Equal(Const.ENQ, par.Escala.ReadByte());
                par.Escala.Write(quadro);
                // The frame must have crossed the pty before the handler reads it (bounded wait).
                for (int i = 0; i < 200 && toledo.GetSerialPort().BytesToRead < 8; i++) System.Threading.Thread.Sleep(10);
                // Mono's SerialPort never raises DataReceived: call the handler it would run.
                toledo.OnDataReceived(toledo.GetSerialPort(), null);
                Assert.Equal(peso, await leitura);
            }
            toledo.Desativar();
        }
    }

    [Fact]
    public void LerPesoWithoutReplyTimesOut()
    {
        using (var par = new ParDePty())
        {
            // With the timeout left at its default.
            var toledo = new ToledoDevice { Porta = par.Porta };
            toledo.Ativar();
            var leitura = Task.Run(() => toledo.LerPeso());
            Assert.True(leitura.Wait(10000));
            Assert.Equal(-9m, leitura.Result);
            toledo.Desativar();
        }
    }

    [Theory]
    [InlineData("\u0002001500\r", 1.5)]
    [InlineData("\u0002IIIII\u0003", -1)]
    [InlineData("\u0002NNNNN\u0003", -2)]
    [InlineData("\u0002SSSSS\u0003", -10)]
    public void BalancaDeviceReplyGivesWeightOrStatusCode(string resposta, double esperado)
    {
        Assert.Equal((decimal)esperado, new BalancaDevice().InterpretarRespostaPeso(resposta));
    }
}
