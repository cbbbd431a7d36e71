/*
 * Maps client visits to TAB_ClientesVisitas with key Cod. Each visit image must belong to one
 * visit through CodClientesVisitas, without cascading delete.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    internal class TAB_ClientesVisitasMap : EntityTypeConfiguration<TAB_ClientesVisitas>
    {
        public TAB_ClientesVisitasMap()
        {
            this.ToTable("TAB_ClientesVisitas");
            // Primary Key
            this.HasKey(x => x.Cod);
            // Relationships
            this.HasMany(x => x.TAB_ClientesVisitasImagens)
                .WithRequired(x => x.TAB_ClientesVisitas)
                .HasForeignKey(x => x.CodClientesVisitas)
                .WillCascadeOnDelete(false);
        }
    }
}
