/*
 * Period type: Nenhum at 0 is the default, followed by fixed, interval and retroactive at 1 to 3.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum PeriodoTipo
    {
        [Description("Nenhum")]
        Nenhum = 0,
        [Description("Fixo")]
        Fixo = 1,
        [Description("Intervalo")]
        Intervalo = 2,
        [Description("Retroativo")]
        Retroativo = 3
    }
}
