// Members of TAB_ECommerce that the customer portal's API reads; the map leaves them to EF's
// conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ECommerce
    {
        /// <summary>
        /// Whether the store's categories are the product groups or registered apart.
        /// </summary>
        public OrigemCategorias? OrigemCategorias { get; set; }
    }
}
