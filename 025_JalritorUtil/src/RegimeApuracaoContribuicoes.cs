/*
 * Byte-backed regime for recording contributions: only non-cumulative, only cumulative, or both.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum RegimeApuracaoContribuicoes : byte
    {
        /// <summary>
        /// Each description starts with the same digit as the member's value, followed by an en
        /// dash rather than a hyphen.
        /// </summary>
        [Description("1 – Escrituração de operações com incidência exclusivamente no regime não-cumulativo")]
        EscrituracaoExclusivamenteNaoCumulativo = 1,

        [Description("2 – Escrituração de operações com incidência exclusivamente no regime cumulativo")]
        EscrituracaoExclusivamenteCumulativo = 2,

        [Description("3 – Escrituração de operações com incidência nos regimes não-cumulativo e cumulativo")]
        EscrituracaoRegimesNaoCumulativoCumulativo = 3
    }
}
