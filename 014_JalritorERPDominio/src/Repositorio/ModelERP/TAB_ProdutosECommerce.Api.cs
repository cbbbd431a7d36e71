// Members of TAB_ProdutosECommerce that the customer portal's products read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosECommerce
    {
        /// <summary>
        /// The product's name and text in the store; empty: the product's own.
        /// </summary>
        public string Descricao { get; set; }
        public string Texto { get; set; }
    }
}
