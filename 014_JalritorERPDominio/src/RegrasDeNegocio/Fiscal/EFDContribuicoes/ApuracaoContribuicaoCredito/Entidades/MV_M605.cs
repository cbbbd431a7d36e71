/*
 * Holds one payable amount under a field number and a revenue code, both kept as text.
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
    public class MV_M605
    {
        public string NUM_CAMPO { get; set; }
        public string COD_REC { get; set; }
        public Decimal VL_DEBITO { get; set; }
    }
}
