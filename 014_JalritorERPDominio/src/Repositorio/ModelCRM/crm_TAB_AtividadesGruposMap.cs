/*
 * Configures the activity group entity on crm.TAB_AtividadesGrupos, keyed by Cod. It is the
 * principal of ten one-to-many links, each through a CodAtividadesGrupos column on the child. All
 * links but the SLA one are required, and none cascades deletes.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using System.Data.Entity.Spatial;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    internal class crm_TAB_AtividadesGruposMap : EntityTypeConfiguration<crm_TAB_AtividadesGrupos>
    {
        public crm_TAB_AtividadesGruposMap()
        {

            this.ToTable("TAB_AtividadesGrupos", "crm");
            this.HasKey(s => s.Cod);

            // WithRequired makes CodAtividadesGrupos non-nullable on the child, so every task must
            // belong to a group. The same holds for each required link below.
            this.HasMany(e => e.TAB_Tarefas)
                    .WithRequired(e => e.crm_TAB_AtividadesGrupos)
                    .HasForeignKey(e => e.CodAtividadesGrupos)
                    .WillCascadeOnDelete(false);

            // The user-group and permission links name navigations declared on the child entities.
            // Each lambda must match a property there, or model building fails.
            this.HasMany(e => e.erp_TAB_UsuariosGruposCRM)
                .WithRequired(e => e.crm_TAB_AtividadesGrupos)
                .HasForeignKey(e => e.CodAtividadesGrupos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.erp_TAB_UsuariosPermissoesCRMAtividadesTiposCampos)
                .WithRequired(e => e.crm_TAB_AtividadesGrupos)
                .HasForeignKey(e => e.CodAtividadesGrupos)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.erp_TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos)
                .WithRequired(e => e.crm_TAB_AtividadesGrupos)
                .HasForeignKey(e => e.CodAtividadesGrupos)
                .WillCascadeOnDelete(false);

            // Because cascade is off and the link is required, the database's foreign key rejects
            // deleting a group while any activity still references it.
            this.HasMany(e => e.TAB_Atividades)
                    .WithRequired(e => e.crm_TAB_AtividadesGrupos)
                    .HasForeignKey(e => e.CodAtividadesGrupos)
                    .WillCascadeOnDelete(false);

            // On types and statuses the back-reference is named TAB_AtividadesGrupos, without the
            // crm_ prefix used by the other children.
            this.HasMany(e => e.TAB_AtividadesTipos)
                    .WithRequired(e => e.TAB_AtividadesGrupos)
                    .HasForeignKey(e => e.CodAtividadesGrupos)
                    .WillCascadeOnDelete(false);

            this.HasMany(e => e.TAB_AtividadesStatus)
                .WithRequired(e => e.TAB_AtividadesGrupos)
                .HasForeignKey(e => e.CodAtividadesGrupos)
                .WillCascadeOnDelete(false);

            // This is the only optional link here: an SLA may have a null CodAtividadesGrupos and
            // exist without any group.
            this.HasMany(e => e.TAB_SLA)
                    .WithOptional(e => e.TAB_AtividadesGrupos)
                    .HasForeignKey(e => e.CodAtividadesGrupos)
                    .WillCascadeOnDelete(false);

            // Matrix rows and projects below follow the same required, non-cascading rule as the
            // links above.
            this.HasMany(e => e.crm_TAB_AtividadesGruposMatriz)
                    .WithRequired(e => e.crm_TAB_AtividadesGrupos)
                    .HasForeignKey(e => e.CodAtividadesGrupos)
                    .WillCascadeOnDelete(false);

            this.HasMany(e => e.crm_TAB_Projetos)
                    .WithRequired(e => e.crm_TAB_AtividadesGrupos)
                    .HasForeignKey(e => e.CodAtividadesGrupos)
                    .WillCascadeOnDelete(false);

        }
    }
}
