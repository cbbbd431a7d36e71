/*
 * Maps Ambiente to a DARE base address: Producao gets the production host, and every other value
 * gets the other host.
 */
using static Jalritor.Integracoes.GuiaRecolhimento.Enumerados;

namespace Jalritor.Integracoes.GuiaRecolhimento.DARE
{
    public class URL
    {

        public static string PegarUrlDARE(Ambiente ambiente)
        {
            if (ambiente == Ambiente.Producao)
                return "https://apigateway.fazenda.sp.gov.br/dare-icms";
            else
                return "https://apigateway-hml.fazenda.sp.gov.br/dare-icms";
        }

    }
}
