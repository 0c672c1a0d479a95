/*
 * Sale enumerations: how a barcode maps to id and reference, and discount versus surcharge.
 */
namespace PDV.Enums
{
    public enum OrigemCodigoBarraEnum
    {
        ApenasId,
        IdReferencia,
        ApenasReferencia,
        ReferenciaId
    };

    public enum DescontoAcrescimoEnum
    {
        Desconto,
        Acrescimo
    }
}
