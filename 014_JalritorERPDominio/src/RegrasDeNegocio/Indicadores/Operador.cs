/*
 * Condition operators: the comparisons take 1 to 6 in increasing order from less-than to
 * greater-than, ContemEm is 7, and the logical connectors E and Ou are 8 and 9.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum Operador
    {
        [Description("Menor que")]
        Menor = 1,
        [Description("Menor ou Igual à")]
        MenorIgual = 2,
        [Description("Igual à")]
        Igual = 3,
        [Description("Diferente de")]
        DiferenteDe = 4,
        [Description("Maior ou Igual à")]
        MaiorIgual = 5,
        [Description("Maior que")]
        Maior = 6,
        [Description("Contém Em")]
        ContemEm = 7,
        [Description("E")]
        E = 8,
        [Description("Ou")]
        Ou = 9
    }
}
