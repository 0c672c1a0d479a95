namespace PDV.Enums
{
    /// <summary>
    /// Lista de tipos de documento de emissão.
    /// </summary>
    public enum TipoDocumentoEmissaoEnum
    {
        /// <summary>
        /// The explicit numbers fix the stored value of each document type, so inserting or
        /// reordering members changes nothing.
        /// </summary>
        NFCe = 0,
        NFe = 1
    }
}
