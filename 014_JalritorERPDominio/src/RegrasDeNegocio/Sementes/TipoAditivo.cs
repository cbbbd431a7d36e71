/*
 * Kinds of seed additive.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes
{
    /// <summary>
    /// Enumerador do tipo de aditivo
    /// </summary>
    public enum TipoAditivo
    {
        [Description("Reembalagem")]
        Reembalagem = 0,
        [Description("Tratamento")]
        Tratamento = 1,
        /// <summary>
        /// Ambos is a separate value, 2, not a flag combination of Reembalagem and Tratamento.
        /// </summary>
        [Description("Reembalagem/Tratamento")]
        Ambos = 2
    }
}
