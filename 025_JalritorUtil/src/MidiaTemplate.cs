/*
 * Media kinds for a template header; the descriptions hold uppercase type names.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum MidiaTemplate
    {
        [Description("IMAGE")]
        Imagem = 1,

        [Description("DOCUMENT")]
        Documento = 2
    }
}
