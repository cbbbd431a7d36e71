/*
 * Maps crm_TAB_AtividadesTiposCamposEspecificos to table TAB_AtividadesTiposCamposEspecificos in
 * the crm schema, with Cod as its single-column primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_AtividadesTiposCamposEspecificosMap : EntityTypeConfiguration<crm_TAB_AtividadesTiposCamposEspecificos>
    {
        public crm_TAB_AtividadesTiposCamposEspecificosMap()
        {
            this.ToTable("TAB_AtividadesTiposCamposEspecificos", "crm");
            this.HasKey(s => s.Cod);
        }
    }
}
