/*
 * Template header kind (none, media or text) with display descriptions.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum CabecalhoTemplate
    {
        /// <summary>
        /// Nenhum has an empty description, so it shows as blank text.
        /// </summary>
        [Description("")]
        Nenhum = 0,

        [Description("Mídia")]
        Midia = 1,
        [Description("Texto")]
        Texto = 2
    }
}
