/*
 * Contributor status; 0 is NaoContribuinteICMS, and Ambos, value 2, covers both.
 */
using System.ComponentModel;

namespace Jalritor.Impostos {
    public enum ContribuinteICMS {
        [Description("Não Contribuinte do ICMS")]
        NaoContribuinteICMS = 0,
        [Description("Contribuinte do ICMS")]
        ContribuinteICMS = 1,
        [Description("Ambos")]
        Ambos = 2,
    }
}
