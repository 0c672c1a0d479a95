using SharpBal;
using SharpBal.Devices.Filizola;
using Xunit;

public class FilizolaTests
{
    [Fact]
    public void ReplyFrameGivesWeightInKilograms()
    {
        var device = new FilizolaDeviceOld(new Balanca());
        Assert.Equal(1.5m, device.InterpretarRespostaPeso("\u000201500\u0003"));
    }
}
