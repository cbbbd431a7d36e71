// Stand-in for the WhatsappBusiness.CloudApi package (not served by NuGet here): the account
// settings the client is built from. Only the members 018's WhatsApp service sets.
namespace WhatsappBusiness.CloudApi.Configurations
{
    public class WhatsAppBusinessCloudApiConfig
    {
        public string AccessToken { get; set; }
        public string WhatsAppBusinessAccountId { get; set; }
        public string WhatsAppBusinessId { get; set; }
        public string WhatsAppBusinessPhoneNumberId { get; set; }
    }
}
