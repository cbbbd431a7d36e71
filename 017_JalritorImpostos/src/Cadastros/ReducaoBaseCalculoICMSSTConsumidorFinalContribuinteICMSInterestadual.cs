/*
 * Chooses whether the ICMS ST base is reduced before or after the formula; values start at 1, so 0
 * names no member.
 */
using System.ComponentModel;

namespace Jalritor.Impostos.Cadastros {
    public enum ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual {
        [Description("Reduzir base antes de aplicar a fórmula")]
        ReduzirBaseAntesAplicarFormula = 1,
        [Description("Reduzir base após aplicar a fórmula")]
        ReduzirBaseDepoisAplicarFormula = 2,
    }
}
