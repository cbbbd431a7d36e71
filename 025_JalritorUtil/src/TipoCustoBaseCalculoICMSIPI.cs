/*
 * Which cost (plain, average or replacement) serves as the base for the ICMS and IPI calculation.
 */
using System.ComponentModel;

namespace Jalritor.Util
{
    public enum TipoCustoBaseCalculoICMSIPI
    {
        [Description("Custo")]
        Custo = 1,

        [Description("Custo Médio")]
        CustoMedio = 2,

        [Description("Custo Reposição")]
        CustoReposicao = 3,
    }
}
