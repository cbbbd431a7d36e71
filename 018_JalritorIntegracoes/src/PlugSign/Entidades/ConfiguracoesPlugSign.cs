/*
 * Holds the fixed PlugSign API base URL and the signing-view link built from ChaveDocumento and
 * ChaveSolicitacaoAssinatura. If either is unset, the link has an empty segment in its place.
 */
namespace Jalritor.Integracoes.PlugSign.Entidades
{
    public class ConfiguracoesPlugSign
    {
        public string UrlBase { get { return "https://app.plugsign.com.br/api"; } }

        public string UrlSolicitacaoAssinatura { get { return "https://app.plugsign.com.br/view/" + ChaveDocumento + "?signingKey=" + ChaveSolicitacaoAssinatura; } }

        public string ChaveSolicitacaoAssinatura { get; set; }
        public string ChaveDocumento { get; set; }
    }
}
