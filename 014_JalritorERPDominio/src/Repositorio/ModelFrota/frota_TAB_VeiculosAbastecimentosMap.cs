/*
 * Maps fueling records to frota.TAB_VeiculosAbastecimentos keyed on Cod and fixes how their
 * amounts, quantity and KM are stored. Their optional links to accounts and trips are declared in
 * the maps of those parents.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
    internal class frota_TAB_VeiculosAbastecimentosMap : EntityTypeConfiguration<frota_TAB_VeiculosAbastecimentos>
    {
        public frota_TAB_VeiculosAbastecimentosMap()
        {
            // Primary Key
            this.HasKey(s => s.Cod);

            // Table & Column Mappings
            this.ToTable("TAB_VeiculosAbastecimentos", "frota");

            // SQL Server's money type is fixed at four decimals, so precision 19,4 matches it
            // rather than narrowing it.
            this.Property(e => e.Valor)
                .HasPrecision(19, 4).HasColumnType("money");

            this.Property(e => e.ValorArla)
                .HasPrecision(19, 4).HasColumnType("money");

            this.Property(e => e.OutrosValores)
                .HasPrecision(19, 4).HasColumnType("money");

            // Without a column type, this maps to decimal(18,2), keeping two decimal places for
            // both Quantidade and KM.
            this.Property(e => e.Quantidade)
                .HasPrecision(18, 2);

            this.Property(e => e.KM)
                .HasPrecision(18, 2);
        }
    }
}
