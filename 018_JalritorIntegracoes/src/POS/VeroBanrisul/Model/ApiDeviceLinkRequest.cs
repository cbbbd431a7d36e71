/*
 * Body of a Vero/Banrisul device-link request, carrying the PDV token, merchant document and
 * device token.
 */
namespace Jalritor.Integracoes.POS.VeroBanrisul.Model
{
    public class ApiDeviceLinkRequest
    {
        public string pdvToken { get; set; }
        public string merchantDocumentNumber { get; set; }
        public string deviceToken { get; set; }
    }
}
