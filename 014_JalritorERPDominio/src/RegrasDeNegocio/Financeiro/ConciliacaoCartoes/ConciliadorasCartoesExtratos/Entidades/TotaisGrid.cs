/*
 * Summed amounts for the grid footer, one per value column; ValorTaxaAntecipacao has no total
 * here.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.ConciliadorasCartoesExtratos.Entidades
{
    public class TotaisGrid
    {
        public decimal ValorParcelaTotal { get; set; }
        public decimal ValorTaxaCartaoTotal { get; set; }
        public decimal ValorLiquidoTotal { get; set; }
        public decimal SaldoTotal { get; set; }
    }
}
