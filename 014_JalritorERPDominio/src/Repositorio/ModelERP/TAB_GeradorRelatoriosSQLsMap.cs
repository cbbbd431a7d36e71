/*
 * Maps TAB_GeradorRelatoriosSQLs with Cod as key and makes it the second principal of the join
 * rows in TAB_GeradorRelatoriosArquivosSQLs.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_GeradorRelatoriosSQLsMap : EntityTypeConfiguration<TAB_GeradorRelatoriosSQLs>
    {
        public TAB_GeradorRelatoriosSQLsMap()
        {
            ToTable("TAB_GeradorRelatoriosSQLs");
            this.HasKey(s => s.Cod);

            // Required, and cascade is off: a SQL entry still used by any arquivo link cannot be
            // deleted.
            this.HasMany(e => e.TAB_GeradorRelatoriosArquivosSQLs).WithRequired(e => e.TAB_GeradorRelatoriosSQLs).HasForeignKey(e => e.CodGeradorRelatoriosSQLs).WillCascadeOnDelete(false);
        }
    }
}
