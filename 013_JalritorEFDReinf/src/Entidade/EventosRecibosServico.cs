/*
 * Bundles the client certificate, the environment byte that picks the base URL, and the event id
 * that is matched in replies.
 */
namespace Jalritor.EFDReinf.Entidade
{
    public class EventosRecibosServico
    {
        public System.Security.Cryptography.X509Certificates.X509Certificate2 certificado { get; set; }
        public byte ambiente { get; set; }
        public string IDEvento { get; set; }
    }
}
