// Members of TAB_ComexProcessos that the arrivals calendar's SQL (Relatorios/Comex/Chegadas) reads,
// named as the processes' list, kanban and filter call it (DataChegada); the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ComexProcessos
    {
        public DateTime? DataChegada { get; set; }
    }
}
