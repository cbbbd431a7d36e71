/*
 * Binds crm_TAB_BibliotecaConteudoComentarios to table TAB_BibliotecaConteudoComentarios in the
 * crm schema, keyed on Cod; no relationship is configured here, so any links follow EF
 * conventions.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_BibliotecaConteudoComentarios
internal class crm_TAB_BibliotecaConteudoComentariosMap : EntityTypeConfiguration<crm_TAB_BibliotecaConteudoComentarios>
{
    public crm_TAB_BibliotecaConteudoComentariosMap()
    {
        this.ToTable("TAB_BibliotecaConteudoComentarios", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);
    }
}

}
