/*
 * Print layouts for a boleto; BoletoNormal is 0, so it is the enum's default value.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum LayoutBoletos
    {
        [Description("Boleto Normal")]
        BoletoNormal = 0,

        [Description("Boleto Carnê")]
        BoletoCarne = 1,

        [Description("Boleto 80mm")]
        Boleto80mm = 2
    }
}
