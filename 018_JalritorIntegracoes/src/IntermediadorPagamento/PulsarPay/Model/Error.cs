/*
 * Error body parsed from exception messages; RealizarTransferencia searches error for token
 * phrases.
 */
namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model
{
    internal class Error
    {
        public string mensagem { get; set; }
        public string error { get; set; }
    }
}
