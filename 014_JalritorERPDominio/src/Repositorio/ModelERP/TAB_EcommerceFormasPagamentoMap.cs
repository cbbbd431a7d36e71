/*
 * Maps TAB_EcommerceFormasPagamento to the table of the same name, with Cod as the primary key and
 * conventions for the other columns.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_EcommerceFormasPagamentoMap : EntityTypeConfiguration<TAB_EcommerceFormasPagamento>
    {
        public TAB_EcommerceFormasPagamentoMap()
        {
            // table / schema mapping
            this.ToTable("TAB_EcommerceFormasPagamento");
            this.HasKey(s => s.Cod);
        }
    }
}
