namespace Jalritor.Boleto
{
    /// <summary>
    /// Sistema uses the direct-upload name; Finnet uses the COB.* transfer-network name.
    /// </summary>
    public enum TipoArquivo
    {
        Sistema,

        Finnet,

        /// <summary>
        /// Names the callers use: CNAB for the file sent by the system, TXT for the integration
        /// (Finnet) file.
        /// </summary>
        CNAB = Sistema,
        TXT = Finnet
    }
}
