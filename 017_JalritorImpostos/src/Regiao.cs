/*
 * Lists regions with implicit values: Nenhum is 0, Interno 1, R1 2 and R2 3, then the 27 state
 * codes from AC at 4 to TO at 30, and EX at 31. Since no value is explicit, inserting or
 * reordering a member renumbers every later one. R1 here is 2 while RegiaoICMSInterestadual.R1 is
 * 1, so converting between the two by number gives a different member.
 */
using System.ComponentModel;

namespace Jalritor.Impostos {
    public enum Regiao {
        [Description("")]
        Nenhum,
        [Description("Interno")]
        Interno,
        [Description("Sul/Sudeste")]
        R1,
        [Description("Norte/Nordeste")]
        R2,
        [Description("AC")]
        AC,
        [Description("AL")]
        AL,
        [Description("AP")]
        AP,
        [Description("AM")]
        AM,
        [Description("BA")]
        BA,
        [Description("CE")]
        CE,
        [Description("DF")]
        DF,
        [Description("ES")]
        ES,
        [Description("GO")]
        GO,
        [Description("MA")]
        MA,
        [Description("MT")]
        MT,
        [Description("MS")]
        MS,
        [Description("MG")]
        MG,
        [Description("PA")]
        PA,
        [Description("PB")]
        PB,
        [Description("PR")]
        PR,
        [Description("PE")]
        PE,
        [Description("PI")]
        PI,
        [Description("RJ")]
        RJ,
        [Description("RN")]
        RN,
        [Description("RS")]
        RS,
        [Description("RO")]
        RO,
        [Description("RR")]
        RR,
        [Description("SC")]
        SC,
        [Description("SP")]
        SP,
        [Description("SE")]
        SE,
        [Description("TO")]
        TO,
        [Description("EX")]
        EX,
    }
}
