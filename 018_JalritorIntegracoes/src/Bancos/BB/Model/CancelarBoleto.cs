/*
 * Request and answer of a BB write-off. The request carries only numeroConvenio, and the answer
 * carries the contract number plus the date and time of the write-off; ErrorCancelamento reads its
 * errors list.
 */
using System.Collections.Generic;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.Bancos.BB.Model
{
    public class CancelarBoleto
    {
        public int numeroConvenio { get; set; }
    }

    public class CancelarBoletoResponse
    {
        public string numeroContratoCobranca { get; set; }
        public string dataBaixa { get; set; }
        public string horarioBaixa { get; set; }
    }

    class ErrorCancelamento
    {
        public List<ErroCancelamento> errors { get; set; }
    }

    class ErroCancelamento
    {
        public string code { get; set; }
        public string message { get; set; }
    }
}
