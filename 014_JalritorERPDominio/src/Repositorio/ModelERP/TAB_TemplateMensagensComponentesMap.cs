/*
 * Maps the TAB_TemplatesMensagensComponentes entity to its table, keyed by Cod, and declares it as
 * the required parent of four child sets. Each child refers to its component through a
 * CodTemplatesMensagensComponentes column. With cascade delete turned off on every link, a
 * component can only be deleted after rows in all four child tables stop referring to it.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;

    internal class TAB_TemplateMensagensComponentesMap : EntityTypeConfiguration<TAB_TemplatesMensagensComponentes>
    {

        public TAB_TemplateMensagensComponentesMap()
        {
            ToTable("TAB_TemplatesMensagensComponentes");

            HasKey(s => s.Cod);


            // WithRequired makes the foreign key non-nullable, so a child row cannot be saved
            // without a component.
            HasMany(e => e.TAB_ConfiguradorEnvioMensagemDeParaTemplate).WithRequired(e => e.TAB_TemplatesMensagensComponentes).HasForeignKey(e => e.CodTemplatesMensagensComponentes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RotinasAutomaticasAlertaFinanceiroDePara).WithRequired(e => e.TAB_TemplatesMensagensComponentes).HasForeignKey(e => e.CodTemplatesMensagensComponentes).WillCascadeOnDelete(false);
            HasMany(e => e.TAB_RotinasAutomaticasEnvioMensagensDePara).WithRequired(e => e.TAB_TemplatesMensagensComponentes).HasForeignKey(e => e.CodTemplatesMensagensComponentes).WillCascadeOnDelete(false);
            // The same column name, CodTemplatesMensagensComponentes, is used as the foreign key
            // in each of the four child tables.
            HasMany(e => e.TAB_AssinaturasEletronicasDePara).WithRequired(e => e.TAB_TemplatesMensagensComponentes).HasForeignKey(e => e.CodTemplatesMensagensComponentes).WillCascadeOnDelete(false);
        }
    }

}
