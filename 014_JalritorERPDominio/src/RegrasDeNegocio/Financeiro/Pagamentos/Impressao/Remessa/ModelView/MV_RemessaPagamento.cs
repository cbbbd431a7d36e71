/*
 * Holds one row of the payment remittance report, bound by RemessaPagamento from the caller's list
 * under the data source name MV_RemessaPagamento.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao.Remessa.ModelView
{
    public class MV_RemessaPagamento
    {
        public string Numero { get; set; }
        public string CodigoBarras { get; set; }
        public string Fornecedor { get; set; }
        public DateTime DataEmissao { get; set; }
        public DateTime DataVencimento { get; set; }
        public DateTime DataAgendamento { get; set; }
        public decimal Valor { get; set; }
    }
}
