// Members of TAB_ComexProcessos that the arrivals calendar (Relatorios/Comex/Chegadas) and the
// processes follow-up report (Relatorios/Comex/AcompanhamentoProcessos) read, named as the
// processes' list, kanban, filter, pre-cost summary and the follow-up's row call them: the process
// and origin numbers, bill of lading, DI channel and dates, shipment, arrival (ETA) and cargo
// presence dates, free time days, certificate of origin and booking; the map leaves them to EF's
// conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ComexProcessos
    {
        public string Numero { get; set; }
        public string NumeroOrigem { get; set; }
        public string NumeroBL { get; set; }
        public TipoCanal? CanalDI { get; set; }
        public DateTime? DataRegistroDI { get; set; }
        public DateTime? DataDesembaraco { get; set; }
        public DateTime? DataEmbarque { get; set; }
        public DateTime? DataChegada { get; set; }
        public DateTime? DataPresencaCarga { get; set; }
        public int? FreeTime { get; set; }
        public string COCodigo { get; set; }
        public string BookingCod { get; set; }
    }
}
