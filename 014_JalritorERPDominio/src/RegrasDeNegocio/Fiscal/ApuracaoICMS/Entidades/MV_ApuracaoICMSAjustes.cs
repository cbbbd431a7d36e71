/*
 * Flat view model of an ICMS adjustment line, without navigation or document list.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades
{
    public class MV_ApuracaoICMSAjustes
    {
        public int Cod { get; set; }
        public int CodICMApuracao { get; set; }
        public string CodigoAjuste { get; set; }
        public string DescricaoAjuste { get; set; }
        public decimal ValorAjuste { get; set; }
        /// <summary>
        /// Nullable but initialised to false, so an unset value reads as false rather than null.
        /// </summary>
        public bool? AjusteManual { get; set; } = false;
        public TipoAjusteICMS? TipoAjuste { get; set; }
    }
}
