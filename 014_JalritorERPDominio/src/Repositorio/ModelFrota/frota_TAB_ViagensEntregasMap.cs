/*
 * Maps trip deliveries to frota.TAB_ViagensEntregas keyed on Cod and stores each of their values
 * as money. The optional link to a trip is set in frota_TAB_ViagensMap.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
    internal class frota_TAB_ViagensEntregasMap : EntityTypeConfiguration<frota_TAB_ViagensEntregas>
    {
        public frota_TAB_ViagensEntregasMap()
        {
            // Primary Key
            this.HasKey(s => s.Cod);

            // Table & Column Mappings
            this.ToTable("TAB_ViagensEntregas", "frota");

            this.Property(e => e.ValorDesconto)
                .HasPrecision(19, 4).HasColumnType("money");

            this.Property(e => e.ValorFrete)
                .HasPrecision(19, 4).HasColumnType("money");

            this.Property(e => e.ValorRecebido)
                .HasPrecision(19, 4).HasColumnType("money");

            this.Property(e => e.BaseCalculoComissao)
                .HasPrecision(19, 4).HasColumnType("money");

            // The percentage uses the same money(19,4) storage as the amounts, so a rate of 2.5 is
            // kept as 2.5000.
            this.Property(e => e.PercentualComissao)
                .HasPrecision(19, 4).HasColumnType("money");
        }
    }
}
