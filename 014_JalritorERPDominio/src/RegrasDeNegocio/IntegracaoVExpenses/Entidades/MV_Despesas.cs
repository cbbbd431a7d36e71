/*
 * Display row for one expense. Dates and amounts are already formatted as strings, and description
 * text sits alongside each code. A code of 0 with a numeric text means the code was not matched to
 * a system record.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoVExpenses.Entidades
{
    [Serializable]
    public class MV_Despesas
    {
        public int Cod { get; set; }
        /// <summary>
        /// Null means the expense has no linked title. ConsultarDespesas treats that the same as
        /// zero.
        /// </summary>
        public int? CodFinanceiroTitulos { get; set; }
        public int? CodFinanceiroBancosCaixa { get; set; }
        public int Numero { get; set; }
        public int CodFuncionarios { get; set; }
        public string Funcionario { get; set; }
        public string Data { get; set; }
        public int CodPlanoContas { get; set; }
        public string PlanoContas { get; set; }
        public string Valor { get; set; }
        public string Descricao { get; set; }
        public string Observacao { get; set; }
        public int CodCentroCustos { get; set; }
        public string CentroCustos { get; set; }
        public int CodCentrosSubCentrosCusto { get; set; }
        public string CentrosSubCentrosCusto { get; set; }
        /// <summary>
        /// Joins the cost center and the sub-cost center for display. For example, "10 - Adm" with
        /// sub code 3 and name "X" gives "10 - Adm - X", and with sub code 0 gives "10 - Adm".
        /// </summary>
        public string CentroCustosGrid { get => CentroCustos + (CodCentrosSubCentrosCusto > 0 ? (" - " + CentrosSubCentrosCusto) : string.Empty); }
        public bool PossuiLancamentoBancosCaixa { get; set; } 
        public bool PossuiLancamentoTitulos { get; set; } 
        public int CodFormaPagamento { get; set; }
        public string DescricaoFormaPagamento { get; set; }
        public string UrlImagem { get; set; }
    }
}
