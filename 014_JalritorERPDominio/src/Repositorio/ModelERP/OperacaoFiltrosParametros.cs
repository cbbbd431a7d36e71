/*
 * Lists the comparison operators for filter parameters, numbered 1 to 7 from less-than up to
 * greater-than.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum OperacaoFiltrosParametros
    {
        [Description("Menor que")]
        Menor = 1,
        [Description("Menor ou Igual à")]
        MenorIgual = 2,
        [Description("Igual à")]
        Igual = 3,
        [Description("Diferente de")]
        DiferenteDe = 4,
        [Description("Maior ou Igual que")]
        MaiorIgual = 5,
        [Description("Maior que")]
        Maior = 6,
        /// <summary>
        /// This is the only two-sided operator. It takes a lower and an upper bound, both
        /// inclusive, so a range of 5 to 10 keeps 5, 7 and 10.
        /// </summary>
        [Description("Maior ou Igual que, Menor ou Igual que")]
        MaiorIgualMenorIgual = 7
    }
}
