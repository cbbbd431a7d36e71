// Members of TAB_ProdutosGrupos that the mobile API's products read; the map leaves them to EF's
// conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosGrupos
    {
        public bool? NaoIntegrarMobile { get; set; }
    }
}
