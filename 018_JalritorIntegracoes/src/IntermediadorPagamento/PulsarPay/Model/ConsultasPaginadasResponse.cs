using System.Collections.Generic;

namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model
{
    /// <summary>
    /// One page of the boleto, boleto credit and transfer lists. Boletos and transfers keep each
    /// entry as it came, and the query reads it into BoletoResponse or DataTransferenciaResponse;
    /// credits are read as CreditoBoleto. The lists start empty so an answer without data still
    /// gives a usable list.
    /// </summary>
    internal class ConsultarBoletoResponse
    {
        public int current_page { get; set; }
        public List<object> data { get; set; } = new List<object>();
        public int last_page { get; set; }
        public int total { get; set; }
    }

    internal class ConsultarCreditoBoletoResponse
    {
        public int current_page { get; set; }
        public List<CreditoBoleto> data { get; set; } = new List<CreditoBoleto>();
        public int last_page { get; set; }
        public int total { get; set; }
    }

    internal class ConsultarTransferenciaResponse
    {
        public int current_page { get; set; }
        public List<object> data { get; set; } = new List<object>();
        public int last_page { get; set; }
        public int total { get; set; }
    }
}
