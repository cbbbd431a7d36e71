namespace Jalritor.ERP.Dominio.Relatorios.Graos.RentabilidadeDiaria
{
    /// <summary>
    /// Geração de dados por tipo de análise
    /// </summary>
    public enum TipoAnalise
    {
        /// <summary>
        /// Selects whether the report is built from profitability or movement data.
        /// </summary>
        Rentabilidade = 0,
        Movimento = 1
    }
}
