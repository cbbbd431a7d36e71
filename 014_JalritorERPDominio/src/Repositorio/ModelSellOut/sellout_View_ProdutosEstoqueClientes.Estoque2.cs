// Columns of the sell-out view that its users read (the customers' stock follow-up report and the
// customer portal's stock API); the map leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelSellOut
{
    public partial class sellout_View_ProdutosEstoqueClientes
    {
        public string Produto { get; set; }
        public string Cliente { get; set; }
        public string Cidade { get; set; }
        public int? CodClientesCategoria { get; set; }
        public int? CodProdutosGrupos { get; set; }
        public string ProdutosGrupos { get; set; }
        public string Vendedor { get; set; }
        public DateTime? DataEstoque { get; set; }
    }
}
