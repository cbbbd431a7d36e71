/*
 * Six column data types with explicit values 0 to 5. Int, at 0, is the default, and each
 * Description gives a Portuguese label for the type name.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FonteDados
{
    public enum TipoDadosColunas
    {
        [Description("Número")]
        Int = 0,

        [Description("Boleano")]
        Bit = 1,

        [Description("Data")]
        Date = 2,

        [Description("Texto")]
        Varchar = 3,

        [Description("Valor")]
        Decimal = 4,

        [Description("Data/Hora")]
        DateTime = 5
    }

}
