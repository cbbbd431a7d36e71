/*
 * Situation filters for seed reports and technical visits, each with a display Description.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Rastreabilidade.Sementes.LaudoVisita
{
    /// <summary>
    /// Tipos de filtro de situação
    /// </summary>
    public enum TiposFiltros
    {
        [Description("Laudo/Floração")]
        LaudoFloracao = 1,
        [Description("Laudo/Pré Colheita")]
        LaudoPreColheita = 2,
        [Description("Visita Técnica")]
        Visita = 3,
        [Description("Todos")]
        Todos = 4
    }
}
