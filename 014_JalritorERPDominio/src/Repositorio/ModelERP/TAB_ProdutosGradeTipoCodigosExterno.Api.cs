// Members of TAB_ProdutosGradeTipoCodigosExterno that the mobile API's external grid codes read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosGradeTipoCodigosExterno
    {
        public string CodigoExterno { get; set; }
    }
}
