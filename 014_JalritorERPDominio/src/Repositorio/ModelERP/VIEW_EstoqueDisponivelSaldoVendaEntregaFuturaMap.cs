/*
 * Maps VIEW_EstoqueDisponivelSaldoVendaEntregaFutura to its database object, keyed by company and
 * product, with Quantidade stored as money.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class VIEW_EstoqueDisponivelSaldoVendaEntregaFuturaMap : EntityTypeConfiguration<VIEW_EstoqueDisponivelSaldoVendaEntregaFutura>
    {
        public VIEW_EstoqueDisponivelSaldoVendaEntregaFuturaMap()
        {
            ToTable("VIEW_EstoqueDisponivelSaldoVendaEntregaFutura");
            // Rows with equal CodEmpresas and CodProdutos would be merged into one tracked entity.
            HasKey(s => new { s.CodEmpresas, s.CodProdutos });
            Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money"); ;
        }
    }
}
