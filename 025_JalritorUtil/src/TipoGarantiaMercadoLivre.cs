/*
 * Warranty types whose values are large, non-sequential numbers rather than a 1-based count; the
 * display text is in the descriptions.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum TipoGarantiaMercadoLivre
    {
        [Description("Sem garantia")]
        SemGarantia = 6150835,

        [Description("Garantia do Vendedor")]
        GarantiaVendedor = 2230280,

        [Description("Garantia de fábrica")]
        GarantiaFabrica = 2230279
    }
}
