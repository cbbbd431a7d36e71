/*
 * Maps TAB_UsuariosRastreamento to its table, storing coordinates with six decimals and linking it
 * optionally to client visits.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_UsuariosRastreamentoMap : EntityTypeConfiguration<TAB_UsuariosRastreamento>
    {
        public TAB_UsuariosRastreamentoMap()
        {
            ToTable("TAB_UsuariosRastreamento");
            HasKey(s => s.Cod);
            Property(p => p.Latitude).HasPrecision(9, 6);
            Property(p => p.Longitude).HasPrecision(9, 6);

            // Visits keep a nullable foreign key, and deleting a tracking row does not cascade to
            // them.
            HasMany(x => x.TAB_ClientesVisitas).WithOptional(x => x.TAB_UsuariosRastreamento).HasForeignKey(x => x.CodUsuariosRastreamento).WillCascadeOnDelete(false);
        }
    }
}
