/*
 * Maps the specific-fields configurator to TAB_CamposEspecificosConfigurador with key Cod and ties
 * three required child sets to it, none with cascading delete.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
    internal class TAB_CamposEspecificosConfiguradorMap : EntityTypeConfiguration<TAB_CamposEspecificosConfigurador>
    {
        public TAB_CamposEspecificosConfiguradorMap()
        {
            this.ToTable("TAB_CamposEspecificosConfigurador");
            // Primary Key
            this.HasKey(s => s.Cod);
            // Relationships
            this.HasMany(t => t.TAB_CamposEspecificos)
                .WithRequired(t => t.TAB_CamposEspecificosConfigurador)
                .HasForeignKey(t => t.CodCamposEspecificosConfigurador)
                .WillCascadeOnDelete(false);
            // Products reference the configurator through CodCamposEspecificosConfiguradorVenda
            // and the TAB_CamposEspecificosConfigurador_Venda navigation; WithRequired makes that
            // key non-nullable, so every product must name one.
            this.HasMany(t => t.TAB_Produtos)
                .WithRequired(t => t.TAB_CamposEspecificosConfigurador_Venda)
                .HasForeignKey(t => t.CodCamposEspecificosConfiguradorVenda)
                .WillCascadeOnDelete(false);
            // This child type comes from the ModelCRM namespace, which is why that using is
            // present.
            this.HasMany(t => t.crm_TAB_AtividadesGrupos)
                .WithRequired(t => t.TAB_CamposEspecificosConfigurador)
                .HasForeignKey(t => t.CodCamposEspecificosConfigurador)
                .WillCascadeOnDelete(false);
        }
    }
}
