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
        Indefinido,

        Sicredi,

        Mvt201,

        CNAB400Sicoob,

        Ins200Alfa,

        /// <summary>
        /// Names the callers use for the 240- and 400-column layouts; the FEBRABAN standard is the
        /// 240-column one.
        /// </summary>
        CNAB240 = CNAB_240,
        Cnab240 = CNAB_240,
        PadraoFebraban = CNAB_240,
        CNAB400 = CNAB_400
    }
}
