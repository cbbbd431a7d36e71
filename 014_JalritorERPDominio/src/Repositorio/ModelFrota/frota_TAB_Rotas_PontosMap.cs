/*
 * Maps route points to frota.TAB_Rotas_Pontos keyed on Cod and stores their coordinates the same
 * way as the route endpoints. It also makes every client record under a point require that point.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
    internal class frota_TAB_Rotas_PontosMap : EntityTypeConfiguration<frota_TAB_Rotas_Pontos>
    {
        public frota_TAB_Rotas_PontosMap()
        {
            // Primary Key
            this.HasKey(s => s.Cod);

            // Table & Column Mappings
            this.ToTable("TAB_Rotas_Pontos", "frota");

            this.Property(e => e.Latitude)
                .HasPrecision(18, 4).HasColumnType("numeric");

            this.Property(e => e.Longitude)
                .HasPrecision(18, 4).HasColumnType("numeric");

            // CodRotasPontos is non-nullable, and deleting a point does not cascade to its client
            // records.
            this.HasMany(e => e.frota_TAB_Rotas_PontosClientes)
                .WithRequired(e => e.frota_TAB_Rotas_Pontos)
                .HasForeignKey(e => e.CodRotasPontos)
                .WillCascadeOnDelete(false);
        }
    }
}
