/*
 * Chooses the base formula; Padrao is 1, so an unset 0 matches neither member.
 */
using System.ComponentModel;

namespace Jalritor.Impostos {
    public enum FormatoCalculoBaseICMSIPI {
        [Description("Padrão")]
        Padrao = 1,
        [Description("Instrução Normativa n° 97/2021 - RS")]
        InstrucaoNormativa97_2021_RS = 2,
    }
}
