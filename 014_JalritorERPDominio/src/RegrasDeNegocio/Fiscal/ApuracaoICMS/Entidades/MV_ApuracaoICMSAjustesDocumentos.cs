using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades
{
    /// <summary>
    /// A fiscal document behind an adjustment of the ICMS assessment, as GravarApuracaoICMSAjustes
    /// hands it on to be saved under its adjustment.
    /// </summary>
    public class MV_ApuracaoICMSAjustesDocumentos
    {
        public int Cod { get; set; }
        public int CodICMApuracaoAjuste { get; set; }
        public TAB_ICMApuracaoAjustes TAB_ICMApuracaoAjustes { get; set; }
        public decimal? ValorAjuste { get; set; }
        public string NumeroDocumento { get; set; }
        public string ChaveDocumento { get; set; }
        public string CodigoItem { get; set; }
        public string CodigoModelo { get; set; }
        public string Serie { get; set; }
        public string CodigoParticipante { get; set; }
        public DateTime? DataEmissao { get; set; }
    }
}
