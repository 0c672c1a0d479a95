/*
 * Lists three fiscal rule kinds: ICMS, PIS and COFINS.
 */
namespace PDV.Enums
{
    public enum TipoRegraFiscalEnum
    {
        ICMS,
        PIS,
        COFINS
    }
}
