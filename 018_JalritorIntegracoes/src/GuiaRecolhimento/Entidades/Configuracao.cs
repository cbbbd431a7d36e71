using System.Security.Cryptography.X509Certificates;

namespace Jalritor.Integracoes.GuiaRecolhimento.Entidades
{
    /// <summary>
    /// Access to the tax guide services: the company's certificate and environment for GNRE, and
    /// the API key and environment for SP's DARE.
    /// </summary>
    public class Configuracao
    {
        public X509Certificate2 Certificado { get; set; }
        public Enumerados.Ambiente AmbienteGNRE { get; set; }
        public string ApiKeyDARE { get; set; }
        public Enumerados.Ambiente AmbienteDARE { get; set; }
    }
}
