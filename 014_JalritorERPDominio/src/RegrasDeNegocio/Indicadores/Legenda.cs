/*
 * Legend placement for charts. None at 0 is the default, the four sides take 1 to 4, and In at 5
 * puts the legend inside the chart's top corner.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum Legenda
    {
        [Description("Sem Legenda")]
        None = 0,
        [Description("Superior")]
        Top = 1,
        [Description("Direita")]
        Right = 2,
        [Description("Inferior")]
        Bottom = 3,
        [Description("Esquerda")]
        Left = 4,
        [Description("Dentro do Gráfico, no Canto Superior")]
        In = 5
    }
}
