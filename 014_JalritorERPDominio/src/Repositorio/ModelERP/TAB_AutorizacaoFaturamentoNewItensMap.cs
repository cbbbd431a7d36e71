/*
 * Maps the item entity to table TAB_AutorizacaoFaturamentoNewItens for Entity Framework 6, with
 * key Cod, and sets the decimal precision and scale of its money columns. ValorTotal and
 * ValorLiquido use (10, 2), so they hold at most 99,999,999.99.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    internal class TAB_AutorizacaoFaturamentoNewItensMap : EntityTypeConfiguration<TAB_AutorizacaoFaturamentoNewItens>
    {
        public TAB_AutorizacaoFaturamentoNewItensMap()
        {
            this.ToTable("TAB_AutorizacaoFaturamentoNewItens");
            // Primary Key
            this.HasKey(t => t.Cod);
            // Properties
            this.Property(t => t.ValorTotal)
                .HasPrecision(10, 2);
            // Precision 12 with scale 8 leaves four digits before the point, so unit prices top
            // out at 9,999.99999999 but keep eight decimals.
            this.Property(t => t.ValorUnitario)
                .HasPrecision(12, 8);
            this.Property(t => t.ValorUnitarioCompraFixacao)
                .HasPrecision(12, 8);
            // (8, 2) caps the Funrural, Senar and Royalties amounts at 999,999.99.
            this.Property(t => t.ValorFunrural)
                .HasPrecision(8, 2);
            this.Property(t => t.ValorSenar)
                .HasPrecision(8, 2);
            this.Property(t => t.ValorSenarCompraFixacao)
                .HasPrecision(8, 2);
            this.Property(t => t.ValorRoyalties)
                .HasPrecision(8, 2);
            this.Property(t => t.ValorLiquido)
                .HasPrecision(10, 2);
        }
    }
}
