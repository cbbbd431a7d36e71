/*
 * Holds one adjustment to a credit, keyed by CodigoCredito. IND_AJ uses the
 * IndicadorAjusteEFDContribuicoes enum, while DT_REF stays free text with no format check.
 */
#region

using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ApuracaoContribuicaoCredito.Entidades
{
    public class MV_M110
    {
        public Int32 CodigoCredito { get; set; }
        public IndicadorAjusteEFDContribuicoes IND_AJ { get; set; }
        public Decimal VL_AJ { get; set; }
        public String COD_AJ { get; set; }
        public String NUM_DOC { get; set; }
        public String DESCR_AJ { get; set; }
        public String DT_REF { get; set; }
    }
}
