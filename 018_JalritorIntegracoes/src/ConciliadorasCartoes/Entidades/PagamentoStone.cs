/*
 * Plain record of one payment: NSU, installment number (a Byte, so 0 to 255), gross and net
 * amounts, payment date, and bank, branch and account strings.
 */
using System;

namespace Jalritor.Integracoes.ConciliadorasCartoes.Entidades
{
    public sealed class PagamentoStone
    {
        public PagamentoStone()
        {
        }

        public string NSUPagamento { get; set; }
        public Byte NumeroParcela { get; set; }
        public decimal ValorBruto { get; set; }
        public decimal ValorLiquido { get; set; }

        public DateTime DataPagamento { get; set; }

        public string Banco { get; set; }
        public string Agencia { get; set; }
        public string Conta { get; set; }
    }
}
