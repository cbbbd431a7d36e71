/*
 * Error body read for HTTP 422; the result is the body's message field exactly as received.
 */
namespace Jalritor.Integracoes.Bancos.Safra.Boleto.Model
{
    public sealed class BoletoResponseErrorProcessamento : BoletoResponseErrorGenerico
    {
        public string code { get; set; }
        public string message { get; set; }
        public new string GeraMensagemErro()
        {
            return message;
        }
    }
}
