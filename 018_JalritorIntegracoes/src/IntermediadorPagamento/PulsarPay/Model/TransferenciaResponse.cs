/*
 * Transfer API reply with status flags, a message and data. RealizarTransferencia copies
 * data.transferencia_externa_id and data.link onto the Transferencia, so a null data makes that
 * copy throw.
 */
namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model
{
    internal class TransferenciaResponse
    {
        public int status_code { get; set; }
        public bool status { get; set; }
        public TransferenciaResponseData data { get; set; }
        public string mensagem { get; set; }
    }

    internal class TransferenciaResponseData
    {
        public object valor { get; set; }
        public int carteira_id { get; set; }
        public int debito_id { get; set; }
        public int transferencia_externa_id { get; set; }
        public int conta_bancaria_id { get; set; }
        public string link { get; set; }
        public string hash { get; set; }
    }
}
