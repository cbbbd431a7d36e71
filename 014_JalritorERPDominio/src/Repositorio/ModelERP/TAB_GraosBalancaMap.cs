/*
 * Maps TAB_GraosBalanca to its table with key Cod and links three child collections through
 * CodGraosBalanca.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP {
    internal class TAB_GraosBalancaMap
        : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_GraosBalanca> {
        public TAB_GraosBalancaMap() {
            // Primary Key
            this.ToTable("TAB_GraosBalanca");
            this.HasKey(s => s.Cod);

            //Child
            this.HasMany(e => e.TAB_GraosBalancaPesos)
                .WithOptional(e => e.TAB_GraosBalanca)
                .HasForeignKey(e => e.CodGraosBalanca)
                .WillCascadeOnDelete(false);

            // Unlike the optional weights link, cameras and user links require a parent row.
            // Cascade delete is off for all three, so deleting a parent that still has children
            // fails.
            this.HasMany(e => e.TAB_GraosBalancaCameras)
                .WithRequired(e => e.TAB_GraosBalanca)
                .HasForeignKey(e => e.CodGraosBalanca)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_UsuariosGraosBalanca)
                .WithRequired(e => e.TAB_GraosBalanca)
                .HasForeignKey(e => e.CodGraosBalanca)
                .WillCascadeOnDelete(false);

        }
    }
}
