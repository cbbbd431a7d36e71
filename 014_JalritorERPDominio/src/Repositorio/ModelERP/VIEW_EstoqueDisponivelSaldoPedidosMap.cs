/*
 * Maps VIEW_EstoqueDisponivelSaldoPedidos to its database object, keyed by order item, company and
 * product.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class VIEW_EstoqueDisponivelSaldoPedidosMap : EntityTypeConfiguration<VIEW_EstoqueDisponivelSaldoPedidos>
    {
        public VIEW_EstoqueDisponivelSaldoPedidosMap()
        {
            ToTable("VIEW_EstoqueDisponivelSaldoPedidos");
            // The order item code keeps rows for the same company and product distinct when they
            // are loaded.
            HasKey(s => new { s.CodPedidosItens, s.CodEmpresas, s.CodProdutos });
            Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money"); ;
        }
    }
}
