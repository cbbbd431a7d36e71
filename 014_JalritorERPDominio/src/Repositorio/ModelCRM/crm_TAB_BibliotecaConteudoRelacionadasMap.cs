/*
 * Maps crm_TAB_BibliotecaConteudoRelacionadas to crm.TAB_BibliotecaConteudoRelacionadas with a
 * composite key and non-null Cod, CodBibliotecaConteudo and Ordem columns.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_BibliotecaConteudoRelacionadasMap : EntityTypeConfiguration<crm_TAB_BibliotecaConteudoRelacionadas>
    {
        public crm_TAB_BibliotecaConteudoRelacionadasMap()
        {
            this.ToTable("TAB_BibliotecaConteudoRelacionadas", "crm");
            // A row is identified by the pair, so the same Cod may repeat under different
            // CodBibliotecaConteudo values, but a repeated pair is rejected.
            this.HasKey(s => new { s.Cod, s.CodBibliotecaConteudo });


            Property(s => s.Cod).IsRequired();
            Property(s => s.CodBibliotecaConteudo).IsRequired();
            Property(s => s.Ordem).IsRequired();
        }
    }
}
