/*
 * Maps crm_V_Contas onto crm.V_Contas, keyed by Cod. It links optionally to CRM activities through
 * their CodContas.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Spatial;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    internal class crm_V_ContasMap : EntityTypeConfiguration<crm_V_Contas>
    {
        public crm_V_ContasMap()
        {

            this.ToTable("V_Contas", "crm");
            this.HasKey(s => s.Cod);

            // CodContas is nullable on activities, so an activity may have no account. Cascade is
            // off, so activities are never deleted through this link.
            this.HasMany(e => e.crm_TAB_Atividades)
                .WithOptional(e => e.crm_V_Contas)
                .HasForeignKey(e => e.CodContas)
                .WillCascadeOnDelete(false);

        }
    }
}
