/*
 * Carries a decimal Quantidade per company and product, with no Cod field or navigation
 * properties.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class VIEW_EstoqueDisponivelSaldoVendaEntregaFutura
    {
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public decimal Quantidade { get; set; }
    }
}
