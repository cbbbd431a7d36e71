// Members of TAB_ProdutosGrade that the mobile API's product grids (synchronised by change date) read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosGrade
    {
        public DateTime? DataUltimaAlteracao { get; set; }
    }
}
