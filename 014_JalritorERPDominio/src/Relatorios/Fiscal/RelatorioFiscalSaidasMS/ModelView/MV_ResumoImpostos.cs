
/*
 * One summary row per tax description, holding a sale amount, a return amount and a net amount.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFiscalSaidasMS.ModelView
{
    public class MV_ResumoImpostos
    {
        public string DescricaoImposto { get; set; }
        public decimal ValorVenda { get; set; }
        public decimal ValorDevolucao { get; set; }
        public decimal ValorLiquido { get; set; }
    }
}
