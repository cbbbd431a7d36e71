namespace Jalritor.Boleto
{
    /// <summary>
    /// Remittance layout; Sisprime handles only CNAB_400.
    /// </summary>
    public enum Layout
    {
        CNAB_240,

        CNAB_400,

        API,

        API_2,

        /// <summary>
        /// Não Definido 
        /// </summary>
        Indefinido
    }
}
