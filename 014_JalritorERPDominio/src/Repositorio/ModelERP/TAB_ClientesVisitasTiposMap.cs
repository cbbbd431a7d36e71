/*
 * Maps visit types to TAB_ClientesVisitasTipos with key Cod. Every visit must reference a type
 * through CodClientesVisitasTipos, and deleting a type does not cascade to visits.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    internal class TAB_ClientesVisitasTiposMap : EntityTypeConfiguration<TAB_ClientesVisitasTipos>
    {
        public TAB_ClientesVisitasTiposMap()
        {
            this.ToTable("TAB_ClientesVisitasTipos");
            // Primary Key
            this.HasKey(s => s.Cod);
            // Relationships
            this.HasMany(t => t.TAB_ClientesVisitas)
                .WithRequired(t => t.TAB_ClientesVisitasTipos)
                .HasForeignKey(t => t.CodClientesVisitasTipos)
                .WillCascadeOnDelete(false);
        }
    }
}
