/*
 * Configures TAB_GeradorRelatoriosArquivos with its table, the Cod key and three dependent
 * collections. TAB_GeradorRelatoriosArquivosSQLs is also configured from the SQL side, so each of
 * its rows joins one arquivo to one SQL. Cascade delete is disabled throughout.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_GeradorRelatoriosArquivosMap : EntityTypeConfiguration<TAB_GeradorRelatoriosArquivos>
    {
        public TAB_GeradorRelatoriosArquivosMap()
        {
            ToTable("TAB_GeradorRelatoriosArquivos");
            this.HasKey(s => s.Cod);

            // Required link: each TAB_GeradorRelatoriosArquivosSQLs row needs an arquivo, so an
            // arquivo that is still referenced cannot be deleted.
            this.HasMany(e => e.TAB_GeradorRelatoriosArquivosSQLs).WithRequired(e => e.TAB_GeradorRelatoriosArquivos).HasForeignKey(e => e.CodGeradorRelatoriosArquivos).WillCascadeOnDelete(false);
            // The foreign key name differs from the navigation name. It is optional, so a message
            // configuration may have no arquivo.
            this.HasMany(e => e.TAB_ConfiguradorEnvioMensagem).WithOptional(e => e.TAB_GeradorRelatoriosArquivos).HasForeignKey(e => e.CodImpressaoGeradorRelatorioArquivos).WillCascadeOnDelete(false);
            // Required through CodGeradorArquivos: scheduled report rows block deletion of their
            // arquivo.
            this.HasMany(e => e.TAB_RotinasAutomaticasEnvioRelatorios).WithRequired(e => e.TAB_GeradorRelatoriosArquivos).HasForeignKey(e => e.CodGeradorArquivos).WillCascadeOnDelete(false);
        }
    }
}
