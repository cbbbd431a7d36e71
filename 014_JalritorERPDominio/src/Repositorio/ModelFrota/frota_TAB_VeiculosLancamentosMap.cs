/*
 * Maps vehicle entries to frota.TAB_VeiculosLancamentos keyed on Cod; their optional links to
 * accounts and trips are declared by those parents' maps.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
    internal class frota_TAB_VeiculosLancamentosMap : EntityTypeConfiguration<frota_TAB_VeiculosLancamentos>
    {
        public frota_TAB_VeiculosLancamentosMap()
        {
            // Primary Key
            this.HasKey(s => s.Cod);

            // Table & Column Mappings
            this.ToTable("TAB_VeiculosLancamentos", "frota");

            // Stored as money with four decimals, like the amounts in the fueling and delivery
            // maps.
            this.Property(e => e.Valor)
                .HasPrecision(19, 4).HasColumnType("money");
        }
    }
}
