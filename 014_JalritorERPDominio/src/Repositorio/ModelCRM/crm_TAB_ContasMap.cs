/*
 * Maps crm_TAB_Contas to crm.TAB_Contas with Cod as primary key; all other mapping is left to EF
 * conventions.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_Contas
internal class crm_TAB_ContasMap : EntityTypeConfiguration<crm_TAB_Contas>
{
    public crm_TAB_ContasMap()
    {
        this.ToTable("TAB_Contas", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);
    }
}

}
