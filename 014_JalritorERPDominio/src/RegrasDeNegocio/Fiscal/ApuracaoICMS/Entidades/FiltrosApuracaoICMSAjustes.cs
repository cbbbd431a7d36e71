/*
 * Criteria for listing the adjustments of one ICMS assessment.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades
{
    public class FiltrosApuracaoICMSAjustes
    {
        public int CodICMApuracao { get; set; }
        /// <summary>
        /// Null leaves the manual flag unfiltered.
        /// </summary>
        public bool? AjusteManual { get; set; }
    }
}
