/*
 * Maps TAB_TemplatesMensagens to its table, keyed by Cod, and sets it as the parent of seven child
 * sets, each linked through a CodTemplatesMensagens column. Components and provider links must
 * have a template. The configurator, automatic routines, provider messages and signature
 * configurations may leave it empty. Cascade delete is off on every link, so deleting a template
 * depends on first dealing with all of these rows.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_TemplatesMensagensMap : EntityTypeConfiguration<TAB_TemplatesMensagens>
    {

        public TAB_TemplatesMensagensMap()
        {
            ToTable("TAB_TemplatesMensagens");

            HasKey(s => s.Cod);

            // Required links give non-nullable foreign keys; the database refuses to delete a
            // template that still has component or provider rows.
            HasMany(e => e.TAB_TemplateMensagensComponentes).WithRequired(e => e.TAB_TemplatesMensagens).HasForeignKey(e => e.CodTemplatesMensagens).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_TemplatesMensagensProvedores).WithRequired(e => e.TAB_TemplatesMensagens).HasForeignKey(e => e.CodTemplatesMensagens).WillCascadeOnDelete(false);
            // Optional links give a nullable CodTemplatesMensagens; EF sets it to null on
            // dependents loaded in the context when the template is deleted, while rows not loaded
            // make the database reject the delete.
            HasMany(e => e.TAB_ConfiguradorEnvioMensagem).WithOptional(e => e.TAB_TemplatesMensagens).HasForeignKey(e => e.CodTemplatesMensagens).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RotinasAutomaticasAlertaFinanceiro).WithOptional(e => e.TAB_TemplatesMensagens).HasForeignKey(e => e.CodTemplatesMensagens).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RotinasAutomaticasEnvioMensagens).WithOptional(e => e.TAB_TemplatesMensagens).HasForeignKey(e => e.CodTemplatesMensagens).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_MensagensProvedores).WithOptional(e => e.TAB_TemplatesMensagens).HasForeignKey(e => e.CodTemplatesMensagens).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_AssinaturasEletronicasConfiguracoesMensagens).WithOptional(e => e.TAB_TemplatesMensagens).HasForeignKey(e => e.CodTemplatesMensagens).WillCascadeOnDelete(false);
        }
    }

}
