// Members of TAB_FinanceiroBancosCaixaExtratos (the bank statement's lines) that the bank
// reconciliation report reads; the map leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_FinanceiroBancosCaixaExtratos
    {
        public int? CodBancos { get; set; }
        public DateTime? Data { get; set; }
        public string Documento { get; set; }
        public string Historico { get; set; }
        public int? IntermediadorPagamentoIDTransacao { get; set; }
        public bool? IgnorarLancamentosAutomaticos { get; set; }
    }
}
