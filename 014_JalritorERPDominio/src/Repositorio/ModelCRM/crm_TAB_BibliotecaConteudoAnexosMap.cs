/*
 * Maps crm_TAB_BibliotecaConteudoAnexos to table TAB_BibliotecaConteudoAnexos in the crm schema,
 * with Cod as its primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_BibliotecaConteudoAnexosMap : EntityTypeConfiguration<crm_TAB_BibliotecaConteudoAnexos>
    {
        public crm_TAB_BibliotecaConteudoAnexosMap()
        {
            this.ToTable("TAB_BibliotecaConteudoAnexos", "crm");
            this.HasKey(s => s.Cod);
        }
    }
}
