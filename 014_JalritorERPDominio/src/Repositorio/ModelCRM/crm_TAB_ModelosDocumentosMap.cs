/*
 * Binds crm_TAB_ModelosDocumentos to table TAB_ModelosDocumentos in schema crm, keyed on Cod, with
 * no explicit relationships.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_ModelosDocumentos
internal class crm_TAB_ModelosDocumentosMap : EntityTypeConfiguration<crm_TAB_ModelosDocumentos>
{
    public crm_TAB_ModelosDocumentosMap()
    {
        this.ToTable("TAB_ModelosDocumentos", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);
    }
}

}
