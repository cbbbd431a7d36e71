/*
 * Entity Framework mapping for report versions, keyed on Cod; three child tables reference a
 * version through CodGeradorRelatoriosVersoes, none with cascade delete.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_GeradorRelatoriosVersoesMap : EntityTypeConfiguration<TAB_GeradorRelatoriosVersoes>
    {
        public TAB_GeradorRelatoriosVersoesMap()
        {

            //Nome da tabela
            this.ToTable("TAB_GeradorRelatoriosVersoes");

            //Chave primária.
            this.HasKey(s => s.Cod);
            // Optional link: a filter's version code may be null.
            this.HasMany(e => e.TAB_FiltrosParametrosPersonalizados)
                .WithOptional(e => e.TAB_GeradorRelatoriosVersoes)
                .HasForeignKey(e => e.CodGeradorRelatoriosVersoes)
                .WillCascadeOnDelete(false);

            // Required link: each file row needs a version, so a version still holding files
            // cannot be deleted.
            this.HasMany(e => e.TAB_GeradorRelatoriosArquivos)
                .WithRequired(e => e.TAB_GeradorRelatoriosVersoes)
                .HasForeignKey(e => e.CodGeradorRelatoriosVersoes)
                .WillCascadeOnDelete(false);

            // SQL rows follow the same required, non-cascading rule.
            this.HasMany(e => e.TAB_GeradorRelatoriosSQLs)
                .WithRequired(e => e.TAB_GeradorRelatoriosVersoes)
                .HasForeignKey(e => e.CodGeradorRelatoriosVersoes)
                .WillCascadeOnDelete(false);
        }
    }
}
