// Members of TAB_OrdensServicosNew that the PDV (Calterio) API's auxiliary sale documents (DAV-OS) read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_OrdensServicosNew
    {
        public int? NumeroDAV { get; set; }
        public DateTime? DataAbertura { get; set; }
        public string HoraInicial { get; set; }
        public int? CodFuncionarios { get; set; }
        public int? CodOrdensServicosNewStatus { get; set; }
        public string Observacoes { get; set; }
        public DateTime? DataImpressaoDAV { get; set; }
        public int? ContadorOrdemOperacaoECFImpressao { get; set; }
    }
}
