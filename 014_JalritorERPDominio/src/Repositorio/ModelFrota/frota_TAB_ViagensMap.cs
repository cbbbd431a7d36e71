/*
 * Maps trips to frota.TAB_Viagens keyed on Cod. Each trip becomes the optional parent of
 * deliveries, vehicle entries and fueling records, each pointing back through a nullable
 * CodViagens. The trip's own optional route link is declared in frota_TAB_RotasMap.
 */
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
    internal class frota_TAB_ViagensMap : EntityTypeConfiguration<frota_TAB_Viagens>
    {
        public frota_TAB_ViagensMap()
        {
            // Primary Key
            this.HasKey(s => s.Cod);

            // Table & Column Mappings
            this.ToTable("TAB_Viagens", "frota");
            // None of the three links cascades, so deleting a trip does not delete its deliveries,
            // entries or fueling records.
            this.HasMany(e => e.frota_TAB_ViagensEntregas)
                .WithOptional(e => e.frota_TAB_Viagens)
                .HasForeignKey(e => e.CodViagens)
                .WillCascadeOnDelete(false);


            this.HasMany(e => e.frota_TAB_VeiculosLancamentos)
                .WithOptional(e => e.frota_TAB_Viagens)
                .HasForeignKey(e => e.CodViagens)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.frota_TAB_VeiculosAbastecimentos)
                .WithOptional(e => e.frota_TAB_Viagens)
                .HasForeignKey(e => e.CodViagens)
                .WillCascadeOnDelete(false);
            
        }
    }
}
