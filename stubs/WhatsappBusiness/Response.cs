// Stand-in for the WhatsappBusiness.CloudApi package (not served by NuGet here): what the Cloud
// API answers to a sent message (the ids of the messages it accepted) and to a business profile
// query.
using System.Collections.Generic;
using Newtonsoft.Json;

namespace WhatsappBusiness.CloudApi.Response
{
    public class WhatsAppResponse
    {
        [JsonProperty("messaging_product")]
        public string MessagingProduct { get; set; }

        [JsonProperty("contacts")]
        public List<WhatsAppContact> Contacts { get; set; } = new List<WhatsAppContact>();

        [JsonProperty("messages")]
        public List<WhatsAppMessage> Messages { get; set; } = new List<WhatsAppMessage>();
    }

    public class WhatsAppContact
    {
        [JsonProperty("input")]
        public string Input { get; set; }

        [JsonProperty("wa_id")]
        public string WhatsAppId { get; set; }
    }

    public class WhatsAppMessage
    {
        [JsonProperty("id")]
        public string Id { get; set; }
    }

    public class BusinessProfileResponse
    {
        [JsonProperty("data")]
        public List<Dictionary<string, object>> Data { get; set; }
    }
}
