namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas
{
    /// <summary>
    /// Forma de Rateio CTe
    /// </summary>
    public enum FormaRateioCte
    {
        /// <summary>
        /// How a CTe amount is split across items: by value, quantity or weight. Zero is Valor.
        /// </summary>
        Valor = 0,
        Quantidade = 1,
        Peso = 2
    }
}
