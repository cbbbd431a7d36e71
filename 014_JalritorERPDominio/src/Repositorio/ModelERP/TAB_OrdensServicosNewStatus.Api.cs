// Members of TAB_OrdensServicosNewStatus that the PDV (Calterio) API's document statuses read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_OrdensServicosNewStatus
    {
        public string Descricao { get; set; }
    }
}
