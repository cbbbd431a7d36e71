/*
 * Warranty period units, with lowercase Portuguese words for days, months and years as
 * descriptions.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum TipoGarantiaMercadoLivrePeriodo
    {
        [Description("dias")]
        Dias = 1,

        [Description("meses")]
        Meses = 2,

        [Description("anos")]
        Anos = 3
    }
}
