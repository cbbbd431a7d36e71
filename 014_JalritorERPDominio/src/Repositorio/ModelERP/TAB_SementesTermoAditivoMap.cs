/*
 * Maps TAB_SementesTermoAditivo to its table, keyed by Cod, and ties each lot row to one term.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_SementesTermoAditivoMap : EntityTypeConfiguration<TAB_SementesTermoAditivo>
    {

        public TAB_SementesTermoAditivoMap()
        {
            ToTable("TAB_SementesTermoAditivo");

            HasKey(s => s.Cod);
            // Every lot needs a term via CodTermoAditivo; with cascade off, the lots must be
            // removed before deleting their term, or the foreign key rejects the delete.
            HasMany(e => e.TAB_SementesTermoAditivoLotes).WithRequired(e => e.TAB_SementesTermoAditivo).HasForeignKey(e => e.CodTermoAditivo).WillCascadeOnDelete(false);

        }
    }

}
