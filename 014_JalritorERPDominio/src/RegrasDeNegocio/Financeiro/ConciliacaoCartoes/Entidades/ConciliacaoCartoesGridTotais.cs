/*
 * Four decimal sums for the reconciliation grid, with no logic here, so callers must fill each
 * total.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.Entidades
{
public class ConciliacaoCartoesGridTotais
{
    public decimal ValorParcelaTotal { get; set; }
    public decimal ValorTaxaCartaoTotal { get; set; }
    public decimal ValorLiquidoTotal { get; set; }
    public decimal SaldoTotal { get; set; }

}
}
