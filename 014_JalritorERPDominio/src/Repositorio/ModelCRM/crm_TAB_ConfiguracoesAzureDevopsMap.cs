/*
 * Sends crm_TAB_ConfiguracoesAzureDevops to table TAB_ConfiguracoesAzureDevops under schema crm
 * and keys it on Cod; every other column follows EF Code First conventions.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_ConfiguracoesAzureDevops
internal class crm_TAB_ConfiguracoesAzureDevopsMap : EntityTypeConfiguration<crm_TAB_ConfiguracoesAzureDevops>
{
    public crm_TAB_ConfiguracoesAzureDevopsMap()
    {
        this.ToTable("TAB_ConfiguracoesAzureDevops", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);
    }
}

}
