/*
 * Maps TAB_Historicos to its table keyed on Cod and links it to the TAB_FinanceiroBancosCaixa rows
 * that reference it.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations.Schema;

    internal class TAB_HistoricosMap : EntityTypeConfiguration<TAB_Historicos>
    {
        public TAB_HistoricosMap()
        {
            this.ToTable("TAB_Historicos");
            this.HasKey(s => s.Cod);

            // The optional link makes CodHistoricos nullable, so a row may carry none, and with
            // cascade off, deleting a history does not delete the rows pointing to it.
            this.HasMany(e => e.TAB_FinanceiroBancosCaixa).WithOptional(e => e.TAB_Historicos).HasForeignKey(e => e.CodHistoricos).WillCascadeOnDelete(false);
        }
    }
}
