/*
 * One row of the remittance report: date, number, the bank's own number, customer, issue and due
 * dates, and amount.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Impressao.Remessas.ModelView
{
    public class MV_RemessaCobranca
    {
        public DateTime Data { get; set; }

        public string Numero { get; set; }

        public string NossoNumero { get; set; }

        public string Cliente { get; set; }

        public DateTime Emissao { get; set; }

        public DateTime Vencimento { get; set; }

        public decimal Valor { get; set; }
    }
}
