/*
 * Kinds of template component (text, image, document or variable) with Portuguese display
 * descriptions.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum TipoComponenteTemplate
    {
        [Description("Texto")]
        TEXT = 1,

        [Description("Imagem")]
        IMAGE = 2,

        [Description("Documento")]
        DOCUMENT = 3,
        [Description("Variável")]
        Variavel = 4,
    }
}
