/*
 * Maps VIEW_PedidoItemSaldo to its database object keyed by Cod, with quantity, delivered quantity
 * and balance all stored as money.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class VIEW_PedidoItemSaldoMap : EntityTypeConfiguration<VIEW_PedidoItemSaldo>
    {
        public VIEW_PedidoItemSaldoMap()
        {
            ToTable("VIEW_PedidoItemSaldo");
            HasKey(s => s.Cod);
            // money has four decimal places, which matches the declared scale of 4.
            Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money"); ;
            Property(e => e.QuantidadeEntregue).HasPrecision(19, 4).HasColumnType("money"); ;
            Property(e => e.Saldo).HasPrecision(19, 4).HasColumnType("money"); ;
        }
    }
}
