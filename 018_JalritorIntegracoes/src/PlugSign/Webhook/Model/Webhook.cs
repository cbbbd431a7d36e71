/*
 * Shape of a webhook message: document key, signing key, status and webhook type, all as strings.
 */
namespace Jalritor.Integracoes.PlugSign.Webhook.Model
{
    public class Webhook
    {
        public string document_key { get; set; }
        public string signing_key { get; set; }
        public string status { get; set; }

        public string webhook_type { get; set; }
    }
}
