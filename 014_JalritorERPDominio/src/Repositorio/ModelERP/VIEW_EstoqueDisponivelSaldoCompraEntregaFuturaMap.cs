/*
 * Maps VIEW_EstoqueDisponivelSaldoCompraEntregaFutura to the same-named database object, with a
 * composite key and a money-typed quantity.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class VIEW_EstoqueDisponivelSaldoCompraEntregaFuturaMap : EntityTypeConfiguration<VIEW_EstoqueDisponivelSaldoCompraEntregaFutura>
    {
        public VIEW_EstoqueDisponivelSaldoCompraEntregaFuturaMap()
        {
            ToTable("VIEW_EstoqueDisponivelSaldoCompraEntregaFutura");
            // Entity Framework needs a key; rows sharing company and product codes would load as
            // one entity.
            HasKey(s => new { s.CodEmpresas, s.CodProdutos });
            Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money"); ;

        }
    }
}
