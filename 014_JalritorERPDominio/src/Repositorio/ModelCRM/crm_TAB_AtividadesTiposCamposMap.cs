/*
 * Maps crm_TAB_AtividadesTiposCampos to TAB_AtividadesTiposCampos in schema crm with key Cod; its
 * optional type link is declared in crm_TAB_AtividadesTiposMap.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesTiposCamposMap : EntityTypeConfiguration<crm_TAB_AtividadesTiposCampos>
    {
        public crm_TAB_AtividadesTiposCamposMap()
        {
            ToTable("TAB_AtividadesTiposCampos", "crm");
            HasKey(s => s.Cod);

        }
    }
}
