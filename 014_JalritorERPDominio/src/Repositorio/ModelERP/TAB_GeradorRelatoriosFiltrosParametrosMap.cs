/*
 * Maps the filter and parameter entity to its table, with Cod as the key, and sets up its optional
 * one-to-many link to items.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_GeradorRelatoriosFiltrosParametrosMap : EntityTypeConfiguration<TAB_GeradorRelatoriosFiltrosParametros>
    {
        public TAB_GeradorRelatoriosFiltrosParametrosMap()
        {
            this.ToTable("TAB_GeradorRelatoriosFiltrosParametros");
            this.HasKey(s => s.Cod);
           
            // Cascade delete is off, so the database does not remove items along with their owner;
            // the entity removes them itself during delete validation. WithOptional lets an item
            // have no owner.
            this.HasMany(e => e.TAB_GeradorRelatoriosFiltrosParametrosItens).WithOptional(e => e.TAB_GeradorRelatoriosFiltrosParametros).HasForeignKey(e => e.CodGeradorRelatoriosFiltrosParametros).WillCascadeOnDelete(false);
        }
    }
}
