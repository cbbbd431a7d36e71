/*
 * Maps TAB_NotasReferenciadas to its table, keyed on Cod, as parent of
 * TAB_NotasItensRateioFreteCTe rows linked through a nullable CodNotasReferenciada. Because the
 * link is optional and cascade delete is off, deleting a referenced note does not delete those
 * rows with it.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_NotasReferenciadasMap

    internal class TAB_NotasReferenciadasMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_NotasReferenciadas>
    {
        public TAB_NotasReferenciadasMap()
        {
            // Primary Key
            this.ToTable("TAB_NotasReferenciadas");
            this.HasKey(s => s.Cod);
            


            // Relationship


            this.HasMany(e => e.TAB_NotasItensRateioFreteCTe).WithOptional(e => e.TAB_NotasReferenciadas).HasForeignKey(e => e.CodNotasReferenciada).WillCascadeOnDelete(false);



        }
    }

    #endregion

}
