/*
 * Error types for boleto generation, each returning a Portuguese message from GeraMensagemErro: a
 * fixed one for an unauthorized request, a fixed one for a malformed request body, and one for
 * other failures that can carry a message from the caller.
 */
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using Newtonsoft.Json;


namespace Jalritor.Integracoes.Bancos.Asaas.Boleto.Model
{
    #region Erros de geracao do boleto
    public sealed class BoletoResponseErrorSemAutorizacao : BoletoResponseErrorGenerico
    {
        public string GeraMensagemErro()
        {
            return "Não autorizado. Verifique o token no dashboard do Asaas.";
        }
    }

    public sealed class BoletoResponseErrorRequisicaoInvalida : BoletoResponseErrorGenerico
    {
        public string GeraMensagemErro()
        {
            return "O body da requisição está com o formato errado.";
        }
    }

    public sealed class BoletoResponseErrorIndefinido : BoletoResponseErrorGenerico
    {
        private string _mensagem = "Ocorreu um erro indeterminado ao gerar o boleto.";
        public BoletoResponseErrorIndefinido(string mensagem)
        {
            // A null, empty or whitespace-only message keeps the default text, so GeraMensagemErro
            // never returns a blank message.
            _mensagem = string.IsNullOrWhiteSpace(mensagem) ? _mensagem : mensagem;
        }

        public string GeraMensagemErro()
        {
            return _mensagem;
        }
    }

    #endregion
}
