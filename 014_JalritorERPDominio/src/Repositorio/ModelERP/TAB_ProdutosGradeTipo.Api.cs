// Members of TAB_ProdutosGradeTipo that the mobile API's grid cells (synchronised by change date) read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosGradeTipo
    {
        public DateTime? DataUltimaAlteracao { get; set; }
    }
}
