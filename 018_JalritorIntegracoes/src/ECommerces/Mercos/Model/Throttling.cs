/*
 * Body of a 429 reply: the seconds to wait and the request limit.
 */
namespace Jalritor.Integracoes.ECommerces.Mercos.Model
{
    internal class Throttling
    {
        public int tempo_ate_permitir_novamente { get; set; }
        public int limite_de_requisicoes { get; set; }
    }
}
