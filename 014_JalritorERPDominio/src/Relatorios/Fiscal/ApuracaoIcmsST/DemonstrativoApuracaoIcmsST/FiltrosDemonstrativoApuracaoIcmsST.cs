/*
 * Input for the ICMS ST statement: company code and name, a yyyyMM period such as 202403, the
 * report type and the print mode.
 */
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoApuracaoIcmsST
{
    public class FiltrosDemonstrativoApuracaoIcmsST
    {
        public int CodEmpresas { get; set; }
        public string Empresa { get; set; }
        public int AnoMes { get; set; }
        public TipoRelatorio TipoRelatorio { get; set; }
        public ModoImpressao ModoImpressao { get; set; }
    }
}
