// Members of TAB_PreVenda that the PDV (Calterio) API's auxiliary sale documents (DAV-OR) and the automatic cancelling of pre-sales read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_PreVenda
    {
        public int? NumeroDAV { get; set; }
        public DateTime? Data { get; set; }
        public int? CodEmpresas { get; set; }
        public int? CodClientes { get; set; }
        public int? CodFuncionarios { get; set; }
        public int? Status { get; set; }
        public string Situacao { get; set; }
        public DateTime? DataInclusaoStatus { get; set; }
        public string Observacoes { get; set; }
        public DateTime? DataImpressaoDAV { get; set; }
        public int? ContadorOrdemOperacaoECFImpressao { get; set; }
    }
}
