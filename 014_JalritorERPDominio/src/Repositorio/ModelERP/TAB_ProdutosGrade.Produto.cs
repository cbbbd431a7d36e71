// Members of TAB_ProdutosGrade that the product, price, sale and purchase rules read and write; the map
// leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosGrade
    {
        public bool? Ativo { get; set; }
        public string Descricao { get; set; }
        public string DescricaoLinha { get; set; }
        public string DescricaoColuna { get; set; }
    }
}
