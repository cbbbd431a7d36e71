/*
 * Fixed text returned for HTTP 503, and also when the status is null or 0.
 */
namespace Jalritor.Integracoes.Bancos.Safra.Boleto.Model
{
    public sealed class BoletoResponseErrorServicoIndisponivel : BoletoResponseErrorGenerico
    {
        public new string GeraMensagemErro()
        {
            return "Serviço do Banco Safra momentaneamente indisponível.";
        }
    }
}
