/*
 * Holds five figures of one contribution block: a total, exclusions, base, rate and resulting
 * contribution, all stored as set. MV_Apuracao keeps at most one of these, and it is null by
 * default.
 */
#region

using System;
using System.Data.Common;
using System.Data.SqlClient;
using Jalritor.Util;
using Evvavex.Util;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_M350
    {
        public Decimal VL_TOT_FOL { get; set; }
        public Decimal VL_EXC_BC { get; set; }
        public Decimal VL_TOT_BC { get; set; }
        public Decimal ALIQ_PIS_FOL { get; set; }
        public Decimal VL_TOT_CONT_FOL { get; set; }
    }
}
