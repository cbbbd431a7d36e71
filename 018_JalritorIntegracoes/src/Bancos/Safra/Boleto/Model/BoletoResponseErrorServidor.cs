/*
 * Error body read for HTTP 500, where message is a nested object rather than a string.
 */
namespace Jalritor.Integracoes.Bancos.Safra.Boleto.Model
{
    public sealed class BoletoResponseErrorServidor : BoletoResponseErrorGenerico
    {
        public string code { get; set; }
        public BoletoResponseErrorServidorMensagem message { get; set; }
        public new string GeraMensagemErro()
        {
            // Fixed heading, a newline, then the nested text; a body without the nested object
            // throws here, and Emitir then uses the raw body.
            return "Ocorreu um erro no servidor do Banco Safra." + System.Environment.NewLine + message.message;
        }
    }
    public sealed class BoletoResponseErrorServidorMensagem
    {
        public string code { get; set; }
        public string message { get; set; }
    }

}
