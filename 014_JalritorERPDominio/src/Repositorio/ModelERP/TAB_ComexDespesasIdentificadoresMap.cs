/*
 * Maps TAB_ComexDespesasIdentificadores by Cod and defines its one-to-many relation to
 * TAB_ComexDespesasIdentificadoresDespesas.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ComexDespesasIdentificadoresMap : EntityTypeConfiguration<TAB_ComexDespesasIdentificadores>
    {
        public TAB_ComexDespesasIdentificadoresMap()
        {
            // table / schema mapping
            this.ToTable("TAB_ComexDespesasIdentificadores");
            this.HasKey(s => s.Cod);
            // Each expense row requires a parent through CodComexDespesasIdentificadores. Because
            // cascade is off, the database leaves those rows in place when the parent is deleted.
            this.HasMany(e => e.TAB_ComexDespesasIdentificadoresDespesas).WithRequired(e => e.TAB_ComexDespesasIdentificadores).HasForeignKey(e => e.CodComexDespesasIdentificadores).WillCascadeOnDelete(false);
        }
    }
}
