/*
 * Scale models that Balanca.Modelo accepts; balFilizola selects FilizolaDeviceOld.
 */
namespace SharpBal
{
    public enum ModeloEnum
    {
        balFilizola
    }
}
