// Members of TAB_PreVendaConfiguradorStatus that the product, price, sale and purchase rules read and write; the map
// leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_PreVendaConfiguradorStatus
    {
        public bool? AplicaRegraPromocao { get; set; }
    }
}
