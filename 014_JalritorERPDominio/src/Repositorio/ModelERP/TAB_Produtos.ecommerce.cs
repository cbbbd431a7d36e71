// A member of TAB_Produtos that the customer portal's product queries read; the map leaves it to EF's
// conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Produtos
    {
        /// <summary>
        /// The unit of the product's sales package (the package holds QuantidadeProdutosEmbalagem units).
        /// </summary>
        public string UnidadeVendaEmbalagem { get; set; }
    }
}
