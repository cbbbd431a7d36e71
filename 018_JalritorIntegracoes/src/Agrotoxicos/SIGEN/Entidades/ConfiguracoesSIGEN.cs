/*
 * Holds the SIGEN login token and environment. UrlBase returns the production host only when
 * TipoAmbiente is 1, and the homologation host for 0 or any other value.
 */
namespace Jalritor.Integracoes.Agrotoxicos.SIGEN.Entidades
{
    internal class ConfiguracoesSIGEN
    {
        public string Token { get; set; }
        public byte TipoAmbiente { get; set; } //Tabela AgrotoxicosTiposAmbiente

        public string UrlBase
        {
            get
            {
                if (TipoAmbiente == 1)
                    return "http://sigensvc.cidasc.sc.gov.br";

                return "http://svchomologacao.sigen.cidasc.sc.gov.br";
            }

        }
    }
}
