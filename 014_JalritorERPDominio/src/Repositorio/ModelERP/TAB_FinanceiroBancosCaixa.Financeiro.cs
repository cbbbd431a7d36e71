// Members of TAB_FinanceiroBancosCaixa (the bank and cash entries) that the bank reconciliation
// report and the SQL of the DRE and indicators read (Data, Tipo: 1 in, 0 out, Numero,
// CodFinanceiroTitulosPagamentos); the map leaves them to EF's conventions (a column of the same
// name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_FinanceiroBancosCaixa
    {
        public DateTime? Data { get; set; }
        public bool? Tipo { get; set; }
        public string Numero { get; set; }
        public string Historico { get; set; }
        public int? CodFinanceiroTitulosPagamentos { get; set; }
        public int? IntermediadorPagamentoIDTransacao { get; set; }
    }
}
