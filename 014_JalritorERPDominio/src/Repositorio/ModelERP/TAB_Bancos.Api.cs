// Members of TAB_Bancos that the mobile API's bank accounts read; the map leaves them to EF's
// conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Bancos
    {
        public bool? EmiteBoleto { get; set; }
    }
}
