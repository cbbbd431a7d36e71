/*
 * Binds crm_TAB_ConfiguracoesTarefas to table TAB_ConfiguracoesTarefas in the crm schema with Cod
 * as key; no relationship is configured here.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_ConfiguracoesTarefas
internal class crm_TAB_ConfiguracoesTarefasMap : EntityTypeConfiguration<crm_TAB_ConfiguracoesTarefas>
{
    public crm_TAB_ConfiguracoesTarefasMap()
    {
        this.ToTable("TAB_ConfiguracoesTarefas", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);
    }
}

}
