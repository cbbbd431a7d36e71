/*
 * Binds crm_TAB_ConfiguracoesAtividades to table TAB_ConfiguracoesAtividades in the crm schema
 * with Cod as key; nothing else is set, so properties map by EF convention.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_ConfiguracoesAtividades
internal class crm_TAB_ConfiguracoesAtividadesMap : EntityTypeConfiguration<crm_TAB_ConfiguracoesAtividades>
{
    public crm_TAB_ConfiguracoesAtividadesMap()
    {
        this.ToTable("TAB_ConfiguracoesAtividades", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);
    }
}

}
