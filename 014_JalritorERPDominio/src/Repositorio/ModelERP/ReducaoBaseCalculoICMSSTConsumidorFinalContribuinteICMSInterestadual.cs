/*
 * Sets whether the ICMS-ST base for interstate sales to end-consumer taxpayers is reduced before
 * or after the formula is applied.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual
    {
        [Description("Reduzir base antes de aplicar a fórmula")]
        ReduzirBaseAntesAplicarFormula = 1,
        [Description("Reduzir base após aplicar a fórmula")]
        ReduzirBaseDepoisAplicarFormula = 2
    }
}
