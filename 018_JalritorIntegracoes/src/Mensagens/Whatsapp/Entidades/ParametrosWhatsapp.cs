/*
 * Holds WhatsApp Cloud API credentials and account ids and turns them into the library's
 * configuration object.
 */
using WhatsappBusiness.CloudApi.Configurations;

namespace Jalritor.Integracoes.Mensagens.Whatsapp.Entidades
{
    public class ParametrosWhatsapp
    {
        public bool MensagemTemplate { get; set; }
        public string AccessToken { get; set; }
        public string WhatsAppBusinessAccountId { get; set; }
        public string WhatsAppBusinessId { get; set; }
        public string WhatsAppBusinessPhoneNumberId { get; set; }
        public string IdAplicativo { get; set; }

        /// <summary>
        /// Copies only the token and the three business ids; MensagemTemplate and IdAplicativo are
        /// not part of the returned configuration.
        /// </summary>
        public WhatsAppBusinessCloudApiConfig RetornaConfiguracoes()
        {
            return new WhatsAppBusinessCloudApiConfig
            {
                AccessToken = this.AccessToken,
                WhatsAppBusinessAccountId = this.WhatsAppBusinessAccountId,
                WhatsAppBusinessId = this.WhatsAppBusinessId,
                WhatsAppBusinessPhoneNumberId = this.WhatsAppBusinessPhoneNumberId
            };
        }
    }
}
