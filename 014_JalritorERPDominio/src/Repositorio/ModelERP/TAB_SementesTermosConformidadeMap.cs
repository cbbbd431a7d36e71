/*
 * Entity Framework mapping for TAB_SementesTermosConformidade that sets its table and Cod key and
 * declares the term as principal of its lots.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_SementesTermosConformidadeMap : EntityTypeConfiguration<TAB_SementesTermosConformidade>
    {
        public TAB_SementesTermosConformidadeMap()
        {
            ToTable("TAB_SementesTermosConformidade");
            HasKey(s => s.Cod);

            // Every lot must belong to a term through a non-nullable
            // CodSementesTermosConformidade. Deleting a term does not cascade to its lots.
            HasMany(e => e.TAB_SementesTermosConformidadeLotes).WithRequired(e => e.TAB_SementesTermosConformidade)
                .HasForeignKey(e => e.CodSementesTermosConformidade).WillCascadeOnDelete(false);
        }
    }
}
