/*
 * Field kinds Texto, CodigoBarra and Numerico, numbered 1 to 3, with display text in Description
 * attributes.
 */
using System.ComponentModel;

namespace Jalritor.Util.Etiqueta
{
    public enum TipoCampo
    {
        [Description("Texto")]
        Texto = 1,
        [Description("Código de Barras")]
        CodigoBarra = 2,
        [Description("Numérico")]
        Numerico = 3
    }
}
