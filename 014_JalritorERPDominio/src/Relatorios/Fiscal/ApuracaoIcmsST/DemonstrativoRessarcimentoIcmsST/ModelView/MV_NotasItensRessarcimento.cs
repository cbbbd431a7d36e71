/*
 * Purchase-side ICMS and ICMS ST bases, with their rates as text, for one invoice item identified
 * by CodNotasItens.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoRessarcimentoIcmsST.ModelView
{
    public class MV_NotasItensRessarcimento
    {
        public int CodNotasItens { get; set; }
        public decimal BaseCalculoICMSCompra { get; set; }
        public decimal BaseCalculoICMSTCompra { get; set; }
        public string PercentualAliquotaICMSCompra { get; set; }
        public string PercentualAliquotaICMSSTCompra { get; set; }
    }
}
