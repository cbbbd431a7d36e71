/*
 * One adjustment line of an ICMS assessment, with its code, description, value, type, manual flag
 * and supporting documents.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades
{
    public class ApuracaoICMSAjustes
    {
        public int Cod { get; set; }
        /// <summary>
        /// Navigation to the parent assessment, alongside its key in CodICMApuracao.
        /// </summary>
        public TAB_ICMApuracao TAB_ICMApuracao { get; set; }

        public int CodICMApuracao { get; set; }
        public string CodigoAjuste { get; set; }
        public string DescricaoAjuste { get; set; }
        public decimal ValorAjuste { get; set; }
        /// <summary>
        /// Defaults to false, so lines count as automatic unless set.
        /// </summary>
        public bool AjusteManual { get; set; } = false;
        public TipoAjusteICMS TipoAjuste { get; set; }
        /// <summary>
        /// Not initialised here; null until assigned.
        /// </summary>
        public List<MV_ApuracaoICMSAjustesDocumentos> ApuracaoICMSAjustesDocumentos { get; set; }
    }
}
