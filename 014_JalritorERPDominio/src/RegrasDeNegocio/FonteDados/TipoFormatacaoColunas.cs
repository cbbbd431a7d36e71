/*
 * Column number formats: whole number at 1, then fixed decimals, where the value is one more than
 * the number of places. For example, Valor is 2 for one place and valor6 is 7 for six places.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FonteDados
{
    public enum TipoFormatacaoColunas
    {
        [Description("Número inteiro")]
        Numero = 1,
        [Description("Valor 1 casas decimais")]
        Valor = 2,
        [Description("Valor 2 casas decimais")]
        valor2 = 3,
        [Description("Valor 3 casas decimais")]
        valor3 = 4,
        [Description("Valor 4 casas decimais")]
        valor4 = 5,
        [Description("Valor 5 casas decimais")]
        valor5 = 6,
        [Description("Valor 6 casas decimais")]
        valor6 = 7
    }

}
