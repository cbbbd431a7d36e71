/*
 * Vehicle fuel types numbered 1 to 8 with Portuguese display descriptions; Flex, Hibrido and
 * Outros are plain members of their own, not combinations of other values.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum Combustivel
    {
        [Description("Gasolina")]
        Gasolina = 1,

        [Description("Etanol")]
        Etanol = 2,

        [Description("Flex")]
        Flex = 3,

        [Description("Diesel")]
        Diesel = 4,

        [Description("Híbrido")]
        Hibrido = 5,

        [Description("Elétrico")]
        Eletrico = 6,

        [Description("GNV")]
        GNV = 7,

        [Description("Outros")]
        Outros = 8,
    }
}
