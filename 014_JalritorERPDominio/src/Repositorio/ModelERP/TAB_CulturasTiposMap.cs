/*
 * Entity Framework mapping for TAB_CulturasTipos that sets its table and Cod key. It declares the
 * crop type as principal of three dependent collections, all linked through CodCulturasTipos.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_CulturasTiposMap : EntityTypeConfiguration<TAB_CulturasTipos>
    {
        public TAB_CulturasTiposMap()
        {
            ToTable("TAB_CulturasTipos");
            HasKey(s => s.Cod);

            // A crop may lack a type, so CodCulturasTipos is nullable here. No cascade delete is
            // configured.
            HasMany(e => e.TAB_Culturas).WithOptional(e => e.TAB_CulturasTipos)
                .HasForeignKey(e => e.CodCulturasTipos).WillCascadeOnDelete(false);

            // Impurity discounts require a crop type, so their CodCulturasTipos is non-nullable.
            // No cascade delete is configured.
            HasMany(e => e.TAB_DescontosImpurezas).WithRequired(e => e.TAB_CulturasTipos)
                .HasForeignKey(e => e.CodCulturasTipos).WillCascadeOnDelete(false);

            // Seed species may lack a crop type, so the key is nullable. Deletes are not cascaded.
            HasMany(e => e.TAB_EspeciesSementes).WithOptional(e => e.TAB_CulturasTipos)
                .HasForeignKey(e => e.CodCulturasTipos).WillCascadeOnDelete(false);
        }
    }
}
