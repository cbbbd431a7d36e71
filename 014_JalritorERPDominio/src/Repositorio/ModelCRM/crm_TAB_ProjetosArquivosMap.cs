/*
 * Maps crm_TAB_ProjetosArquivos to crm.TAB_ProjetosArquivos with Cod as key; the required
 * CodProjetos link is configured from crm_TAB_ProjetosMap.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_ProjetosArquivos
internal class crm_TAB_ProjetosArquivosMap : EntityTypeConfiguration<crm_TAB_ProjetosArquivos>
{
    public crm_TAB_ProjetosArquivosMap()
    {
        this.ToTable("TAB_ProjetosArquivos", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);
    }
}

}
