/*
 * Maps frota_TAB_Rotas to frota.TAB_Rotas keyed on Cod and fixes how the origin and destination
 * coordinates are stored. It declares three child collections: expeditions and trips, which may
 * exist without a route, and route points, which may not.
 */
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
    internal class frota_TAB_RotasMap : EntityTypeConfiguration<frota_TAB_Rotas>
    {
        public frota_TAB_RotasMap()
        {
            // Primary Key
            this.HasKey(s => s.Cod);

            // Table & Column Mappings
            this.ToTable("TAB_Rotas", "frota");

            // numeric(18,4) keeps four decimal places and up to fourteen integer digits, so a
            // latitude of -23.55052 is stored as -23.5505.
            this.Property(e => e.LatitudeOrigem)
                .HasPrecision(18, 4).HasColumnType("numeric");

            this.Property(e => e.LongitudeOrigem)
                .HasPrecision(18, 4).HasColumnType("numeric");

            this.Property(e => e.LatitudeDestino)
                .HasPrecision(18, 4).HasColumnType("numeric");

            this.Property(e => e.LongitudeDestino)
                .HasPrecision(18, 4).HasColumnType("numeric");

            this.HasMany(e => e.TAB_Expedicao)
                .WithOptional(e => e.frota_TAB_Rotas)
                .HasForeignKey(e => e.CodRotas)
                .WillCascadeOnDelete(false);

            // WithRequired makes CodRotas non-nullable, so every point belongs to a route.
            // Required links cascade by default, and false switches that off, so deleting a route
            // does not remove its points.
            this.HasMany(e => e.frota_TAB_Rotas_Pontos)
                .WithRequired(e => e.frota_TAB_Rotas)
                .HasForeignKey(e => e.CodRotas)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.frota_TAB_Viagens)
                .WithOptional(e => e.frota_TAB_Rotas)
                .HasForeignKey(e => e.CodRota)
                .WillCascadeOnDelete(false);
        }
    }
}
