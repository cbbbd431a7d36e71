/*
 * Credentials: the application key is the bearer token, the secret key signs header data, and
 * StoneCode starts each request path.
 */
namespace Jalritor.Integracoes.ConciliadorasCartoes.Stone.Entidades
{
    internal sealed class ConfiguracoesStone
    {
        public string ClientApplicationKey { get; set; }
        public string SecretKey { get; set; }
        public string StoneCode { get; set; }
        public string urlBase { get => "https://conciliation.stone.com.br/v1/merchant/"; }
    }
}
