/*
 * Indicator kind, Texto at 1 or Grafico at 2, with no member at 0.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum TipoIndicador
    {
        [Description("Texto")]
        Texto = 1,
        [Description("Gráfico")]
        Grafico = 2
    }
}
