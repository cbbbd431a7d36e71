/*
 * Fixed text for HTTP 401; nothing is read from the response body.
 */
namespace Jalritor.Integracoes.Bancos.Safra.Boleto.Model
{
    public sealed class BoletoResponseErrorSemAutorizacao : BoletoResponseErrorGenerico
    {
        public new string GeraMensagemErro()
        {
            return "Não autorizado. Token inválido ou expirado.";
        }
    }
}
