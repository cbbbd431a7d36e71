namespace Jalritor.ERP.Dominio.Relatorios.VendasMensal
{
    /// <summary>
    /// Enumerador do tipo de análise
    /// </summary>
    public enum TipoAnaliseVendasMensal
    {
        /// <summary>
        /// Groups monthly sales by month or by salesperson.
        /// </summary>
        Mes = 0,
        Vendedor = 1
    }
}
