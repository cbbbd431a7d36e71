/*
 * Comparisons against zero: MaiorQueZero is 1, MenorQueZero is 2 and IgualAZero is 3, with no
 * member at 0.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades
{
    public enum Operadores
    {
        [Description("Maior que zero")]
        MaiorQueZero = 1,
        [Description("Menor que zero")]
        MenorQueZero = 2,
        [Description("Igual a zero")]
        IgualAZero = 3
    }
}
