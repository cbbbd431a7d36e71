
/*
 * One summary row that pairs a tax description with its ICMS base and ICMS amount.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFiscalSaidasMS.ModelView
{
    public class MV_ResumoICMS
    {
        public string DescricaoImposto { get; set; }
        public decimal ValorBaseCalculoICMS { get; set; }
        public decimal ValorICMS { get; set; }
    }
}
