/*
 * Maps TAB_CamposEspecificos to its table with key Cod and configures seven one-to-many links to
 * it. Each link uses a CodCamposEspecificos column on the dependent, and none has cascading
 * delete. The required links (list options, CRM activity type fields and user permissions) need a
 * field on every row. Pre-sale items, service order products and grain contract rows may leave it
 * null.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
    internal class TAB_CamposEspecificosMap : EntityTypeConfiguration<TAB_CamposEspecificos>
    {
        public TAB_CamposEspecificosMap()
        {
            this.ToTable("TAB_CamposEspecificos");
            // Primary Key
            this.HasKey(s => s.Cod);
            // Relationships
            this.HasMany(t => t.TAB_CamposEspecificosLista)
                .WithRequired(t => t.TAB_CamposEspecificos)
                .HasForeignKey(t => t.CodCamposEspecificos)
                .WillCascadeOnDelete(false);
            this.HasMany(t => t.TAB_PreVendaItensCamposEspecificos)
                .WithOptional(t => t.TAB_CamposEspecificos)
                .HasForeignKey(t => t.CodCamposEspecificos)
                .WillCascadeOnDelete(false);
            this.HasMany(t => t.TAB_OrdensServicosNewProdutosCamposEspecificos)
                .WithOptional(t => t.TAB_CamposEspecificos)
                .HasForeignKey(t => t.CodCamposEspecificos)
                .WillCascadeOnDelete(false);
            this.HasMany(t => t.TAB_ContratosGraosCPRCamposEspecificos)
                .WithOptional(t => t.TAB_CamposEspecificos)
                .HasForeignKey(t => t.CodCamposEspecificos)
                .WillCascadeOnDelete(false);
            // Both links from here on are required, so rows in the permission and CRM activity
            // type tables can't exist without a specific field.
            this.HasMany(t => t.TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos)
                .WithRequired(t => t.TAB_CamposEspecificos)
                .HasForeignKey(t => t.CodCamposEspecificos)
                .WillCascadeOnDelete(false);
            // crm_TAB_AtividadesTiposCamposEspecificos comes from the ModelCRM namespace imported
            // above.
            this.HasMany(t => t.crm_TAB_AtividadesTiposCamposEspecificos)
                .WithRequired(t => t.TAB_CamposEspecificos)
                .HasForeignKey(t => t.CodCamposEspecificos)
                .WillCascadeOnDelete(false);
            this.HasMany(t => t.TAB_ContratosGraosCamposEspecificos)
                .WithOptional(t => t.TAB_CamposEspecificos)
                .HasForeignKey(t => t.CodCamposEspecificos)
                .WillCascadeOnDelete(false);
        }
    }
}
