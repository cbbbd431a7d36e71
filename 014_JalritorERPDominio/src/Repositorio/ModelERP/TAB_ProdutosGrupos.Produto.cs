// Members of TAB_ProdutosGrupos that the product, price, sale and purchase rules read and write; the map
// leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosGrupos
    {
        public string Descricao { get; set; }
        public int? CalculoCusto { get; set; }
        public string Familia { get; set; }
    }
}
