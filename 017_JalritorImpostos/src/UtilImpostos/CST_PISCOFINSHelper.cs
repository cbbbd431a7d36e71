/*
 * Decides whether a PIS/Cofins CST counts as exempt by exact string match against a fixed list, so
 * "4" does not match "04". Codes 98 and 99 are exempt only when the rate is 0: ("99", 0.65) gives
 * false, ("99", 0) gives true.
 */
using System.Collections.Generic;

namespace Jalritor.Impostos.UtilImpostos
{
    public static class CST_PISCOFINSHelper
    {
        public static bool RetornaCSTPisCofinsIsentos(string cst, decimal aliquotaPisCofins)
        {
            List<string> cstsIsento = new List<string> { "04", "06", "07", "08", "09", "49", "70", "71", "72", "73", "74", "75", "78", "98", "99" };
            List<string> cstsTributadoRetido = new List<string>();
            cstsTributadoRetido.Add("98");
            cstsTributadoRetido.Add("99");

            if (cstsTributadoRetido.Contains(cst) && aliquotaPisCofins > 0)
                return false;

            return cstsIsento.Contains(cst);

        }
    }
}
