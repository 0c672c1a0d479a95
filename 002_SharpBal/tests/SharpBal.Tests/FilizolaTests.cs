/*
 * Checks how the Filizola driver turns a reply frame into kilograms or a negative status code, and
 * reads weights through Balanca over a pseudo-terminal pair where the test plays the scale.
 */
using System.Threading;
using System.Threading.Tasks;
using SharpBal;
using SharpBal.Devices.Filizola;
using Xunit;

public class FilizolaTests
{
    /// <summary>
    /// The five digits after STX, closed by ETX or CR, are read as thousandths, so 01500 gives 1.5;
    /// a frame of I, N or S gives -1, -2 or -10.
    /// </summary>
    [Theory]
    [InlineData("\u000201500\u0003", 1.5)]
    [InlineData("\u000201500\r", 1.5)]
    [InlineData("\u0002IIIII\u0003", -1)]
    [InlineData("\u0002NNNNN\u0003", -2)]
    [InlineData("\u0002SSSSS\u0003", -10)]
    public void ReplyFrameGivesWeightInKilogramsOrStatusCode(string resposta, double esperado)
    {
        var device = new FilizolaDeviceOld(new Balanca());
        Assert.Equal((decimal)esperado, device.InterpretarRespostaPeso(resposta));
    }

    [Fact]
    public void LerPesoSendsEnqAndReadsTheScaleReply()
    {
        using (var par = new ParDePty())
        {
            var balanca = new Balanca { Modelo = ModeloEnum.balFilizola, Port = par.Porta };
            balanca.Ativar();
            // The fake scale answers only after it has read the ENQ that the library sends.
            Task.Run(() => { if (par.Escala.ReadByte() == Const.ENQ) par.Escala.Write("\u000201500\u0003"); });
            Assert.Equal(1.5m, balanca.LerPeso());
            Assert.Equal("\u000201500\u0003", balanca.UltimaResposta);
            // A second reading started within the first one's two seconds waits for its own reply.
            Thread.Sleep(800);
            // The reply comes 1.5 s after the ENQ, later than the 800 ms pause, so a reading that
            // took the first reply would give 1.5, not 2.25.
            Task.Run(() => { if (par.Escala.ReadByte() == Const.ENQ) { Thread.Sleep(1500); par.Escala.Write("\u000202250\u0003"); } });
            Assert.Equal(2.25m, balanca.LerPeso());
            balanca.Desativar();
        }
    }

    [Fact]
    public void NoReplyGivesZeroAndNoAnswer()
    {
        using (var par = new ParDePty())
        {
            var balanca = new Balanca { Modelo = ModeloEnum.balFilizola, Port = par.Porta };
            balanca.Ativar();
            Assert.Equal(0m, balanca.LerPeso());
            Assert.Null(balanca.UltimaResposta);
            balanca.Desativar();
        }
    }
}
