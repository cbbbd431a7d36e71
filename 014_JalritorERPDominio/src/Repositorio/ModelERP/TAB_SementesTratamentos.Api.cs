// Members of TAB_SementesTratamentos that the mobile API's seed treatments read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_SementesTratamentos
    {
        public string Descricao { get; set; }
    }
}
