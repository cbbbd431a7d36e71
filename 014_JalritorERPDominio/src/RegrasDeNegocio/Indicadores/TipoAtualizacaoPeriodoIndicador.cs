namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    /// <summary>
    /// How a dashboard refreshes its indicators' period. Automatica is the dashboard's "indicator
    /// filter" choice: each indicator keeps the period it was set up with.
    /// </summary>
    public static class TipoAtualizacaoPeriodoIndicador
    {
        public const PeriodoAtualizacaoGrafico Automatica = PeriodoAtualizacaoGrafico.FiltroDoIndicador;
    }
}
