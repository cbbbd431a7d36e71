/*
 * Points crm_TAB_CanalAtendimento at table crm.TAB_CanalAtendimento and keys it on Cod; remaining
 * columns and links follow EF6 Code First conventions.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_CanalAtendimento
internal class crm_TAB_CanalAtendimentoMap : EntityTypeConfiguration<crm_TAB_CanalAtendimento>
{
    public crm_TAB_CanalAtendimentoMap()
    {
        this.ToTable("TAB_CanalAtendimento", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);
    }
}

}
