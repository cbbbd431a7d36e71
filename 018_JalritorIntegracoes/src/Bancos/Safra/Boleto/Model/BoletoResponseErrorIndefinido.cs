/*
 * Starts with a fixed default text and replaces it with the given text unless that text is null,
 * empty or whitespace. GeraMensagemErro returns whichever text it holds.
 */
namespace Jalritor.Integracoes.Bancos.Safra.Boleto.Model
{
    public sealed class BoletoResponseErrorIndefinido : BoletoResponseErrorGenerico
    {
        string mensagem = "Ocorreu um erro indeterminado ao gerar o boleto.";
        public BoletoResponseErrorIndefinido(string mensagem)
        {
            this.mensagem = string.IsNullOrWhiteSpace(mensagem) ? this.mensagem : mensagem;
        }

        public new string GeraMensagemErro()
        {
            return mensagem;
        }
    }
}
