/*
 * Input of a cancellation: the debit ID and the date, which is sent as yyyy-MM-dd.
 */
using System;

namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades
{
    public class Cancelamento
    {
        public string IDBaixaCredito { get; set; }
        public DateTime? Date { get; set; }
    }
}
