/*
 * Maps crm_TAB_AtividadesArquivos to crm.TAB_AtividadesArquivos keyed by Cod;
 * crm_TAB_AtividadesMap makes its CodAtividades link optional, so it may be null.
 */
using System.Data.Entity.ModelConfiguration;
namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_AtividadesArquivosMap : EntityTypeConfiguration<crm_TAB_AtividadesArquivos>
    {
        public crm_TAB_AtividadesArquivosMap()
        {
            this.ToTable("TAB_AtividadesArquivos", "crm");
            this.HasKey(s => s.Cod);
        }
    }
}
