/*
 * Maps TAB_MeiosPagamentos to its table with Cod as key and relates it to its payment forms.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_MeiosPagamentosMap : EntityTypeConfiguration<TAB_MeiosPagamentos>
    {
        public TAB_MeiosPagamentosMap()
        {
            ToTable("TAB_MeiosPagamentos");
            this.HasKey(s => s.Cod);

            // Optional: forms use a nullable CodMeiosPagamentos and are not deleted along with
            // their payment method.
            this.HasMany(e => e.TAB_MeiosPagamentosFormas).WithOptional(e => e.TAB_MeiosPagamentos).HasForeignKey(e => e.CodMeiosPagamentos).WillCascadeOnDelete(false);
        }
    }
}
