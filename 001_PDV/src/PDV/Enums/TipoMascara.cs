/*
 * Lists mask kinds that AplicarMascara maps to editor settings; Nenhum falls through to its
 * defaults.
 */
namespace PDV.Enums
{
    public enum TipoMascara
    {
        Nenhum,
        CEP,
        CNPJ,
        CPF,
        Telefone,
        Celular,
        Valor,
        Placa,
        RNTRC,
        ChaveAcesso,
        CEST,
        NCM,
        Hora,
        SomenteNumero,
        CNPJCPF
    }
}
