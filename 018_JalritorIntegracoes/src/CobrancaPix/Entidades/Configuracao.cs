using System.Security.Cryptography.X509Certificates;
using Jalritor.Integracoes.Bancos.Entidades;

namespace Jalritor.Integracoes.CobrancaPix.Entidades
{
    /// <summary>
    /// Connection settings of a Pix charge integrator: its base URL, the client credentials of
    /// the OAuth token, the certificate and the Pix key the calls act on.
    /// </summary>
    public class Configuracao
    {
        public X509Certificate2 Certificado { get; set; }
        public string URL { get; set; }
        public string ClientID { get; set; }
        public string ClientSecret { get; set; }
        public string ChavePix { get; set; }
        public TipoIntegradorCobrancaPix TipoIntegradorCobrancaPix { get; set; }
        public Ambiente TipoAmbiente { get; set; }
    }
}
