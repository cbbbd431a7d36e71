/*
 * Status and detail codes, with descriptions, from a Zenvia send reply, all kept as strings.
 */
namespace Jalritor.Integracoes.MensagemInstantanea.Zenvia.Model
{
    public class SMSResponse
    {
        public string statusCode { get; set; }
        public string statusDescription { get; set; }
        public string detailCode { get; set; }
        public string detailDescription { get; set; }
    }
}
