/*
 * Holds one expense record as plain data with no behaviour: codes, date, amount, descriptions,
 * payment details, due days and an image address.
 */
using System;

namespace Jalritor.Integracoes.VExpenses.Entidades
    {
        public class Despesas
        {
            public int Cod { get; set; }
            public int Numero { get; set; }
            /// <summary>
            /// These two codes are nullable, unlike every other code here, so either one can be
            /// absent; the plain int fields default to 0 instead.
            /// </summary>
            public int? CodFinanceiroTitulos { get; set; }
            public int? CodFinanceiroBancosCaixa { get; set; }
            public int CodFuncionarios { get; set; }
            public DateTime Data { get; set; }
            public int CodPlanoContas { get; set; }
            public decimal Valor { get; set; }
            public string Descricao { get; set; }
            public string Observacao { get; set; }
            public int CodCentroCustos { get; set; }
            public int CodFormaPagamento { get; set; }
            public string DescricaoFormaPagamento { get; set; }
            public int CodClientesFinanceiro { get; set; }
            public int CodFinanceiroTipoDocumento { get; set; }
            public int DiasVencimento { get; set; }
            public string UrlImagem { get; set; }
        }
    }
