/*
 * Maps crm_TAB_ContratosProdutosCRM to crm.TAB_ContratosProdutosCRM keyed on Cod; its required
 * product link through CodProdutos is configured in crm_TAB_ProdutosMap.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_ContratosProdutosCRM
internal class crm_TAB_ContratosProdutosCRMMap : EntityTypeConfiguration<crm_TAB_ContratosProdutosCRM>
{
    public crm_TAB_ContratosProdutosCRMMap()
    {
        this.ToTable("TAB_ContratosProdutosCRM", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);
    }
}

}
