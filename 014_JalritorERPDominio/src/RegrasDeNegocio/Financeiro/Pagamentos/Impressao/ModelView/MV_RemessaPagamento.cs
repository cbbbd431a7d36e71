/*
 * One printed row of the payment remittance report; RemessaPagamento hands a list of these to the
 * report as the data source named MV_RemessaPagamento.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao.ModelView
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
