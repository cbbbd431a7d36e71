/*
 * Response of a device-link call, exposing a single result string.
 */
namespace Jalritor.Integracoes.POS.VeroBanrisul.Model
{
    public class ApiDeviceLinkResponse
    {
        public string result { get; set; }
    }
}
