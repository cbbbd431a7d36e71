namespace Jalritor.Boleto
{
    /// <summary>
    /// Sistema uses the direct-upload name; Finnet uses the COB.* transfer-network name.
    /// </summary>
    public enum TipoArquivo
    {
        Sistema,

        Finnet
    }
}
