/*
 * Entity Framework mapping for TAB_RotinasAutomaticasAlertaFinanceiro that sets its table and Cod
 * key. It makes the alert the required principal of three child collections, each joined through
 * CodRotinasAutomaticasAlertaFinanceiro. None of these links cascades on delete.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_RotinasAutomaticasAlertaFinanceiroMap : EntityTypeConfiguration<TAB_RotinasAutomaticasAlertaFinanceiro>
    {
        public TAB_RotinasAutomaticasAlertaFinanceiroMap()
        {
            ToTable("TAB_RotinasAutomaticasAlertaFinanceiro");
            HasKey(s => s.Cod);

            // Each company row must belong to an alert, so its foreign key is non-nullable.
            this.HasMany(e => e.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas)
                .WithRequired(e => e.TAB_RotinasAutomaticasAlertaFinanceiro)
                .HasForeignKey(e => e.CodRotinasAutomaticasAlertaFinanceiro).WillCascadeOnDelete(false);

            // Each title-status row must belong to an alert.
            this.HasMany(e => e.TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao)
                .WithRequired(e => e.TAB_RotinasAutomaticasAlertaFinanceiro)
                .HasForeignKey(e => e.CodRotinasAutomaticasAlertaFinanceiro).WillCascadeOnDelete(false);

            // Each mapping row likewise requires its parent alert. All three collections share the
            // same foreign-key property name.
            this.HasMany(e => e.TAB_RotinasAutomaticasAlertaFinanceiroDePara)
                .WithRequired(e => e.TAB_RotinasAutomaticasAlertaFinanceiro)
                .HasForeignKey(e => e.CodRotinasAutomaticasAlertaFinanceiro).WillCascadeOnDelete(false);
        }
    }
}
