/*
 * Binds crm_TAB_BibliotecaInteracoes to table TAB_BibliotecaInteracoes in schema crm with Cod as
 * primary key; no navigation is configured, so EF conventions decide relationships.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_BibliotecaInteracoes
internal class crm_TAB_BibliotecaInteracoesMap : EntityTypeConfiguration<crm_TAB_BibliotecaInteracoes>
{
    public crm_TAB_BibliotecaInteracoesMap()
    {
        this.ToTable("TAB_BibliotecaInteracoes", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);
    }
}

}
