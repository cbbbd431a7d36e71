// Members of TAB_ProdutosECommerceVariantes (a product variant's link to a store) that the store
// integrations read and write; the map leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosECommerceVariantes
    {
        public string CodigoVarianteIntegracao { get; set; }
        public DateTime? DataIntegracao { get; set; }
    }
}
