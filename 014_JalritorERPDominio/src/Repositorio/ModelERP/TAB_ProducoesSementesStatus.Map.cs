/*
 * Maps TAB_ProducoesSementesStatus to its table, keyed on Cod, and links it to the rows that use
 * the status.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProducoesSementesStatusMap : EntityTypeConfiguration<TAB_ProducoesSementesStatus>
    {
        public TAB_ProducoesSementesStatusMap()
        {
            this.ToTable("TAB_ProducoesSementesStatus");
            this.HasKey(s => s.Cod);
            // WithOptional lets CodProducoesSementesStatus be null, and with cascade off the
            // database keeps those rows when a status is deleted.
            HasMany(e => e.TAB_ProducoesSementes).WithOptional(e => e.TAB_ProducoesSementesStatus).HasForeignKey(e => e.CodProducoesSementesStatus).WillCascadeOnDelete(false);
        }
    }
}
