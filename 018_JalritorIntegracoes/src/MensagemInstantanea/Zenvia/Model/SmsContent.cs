using System.Collections.Generic;

namespace Jalritor.Integracoes.MensagemInstantanea.Zenvia.Model
{
    public class SMS
    {
        public string from { get; set; }
        public string to { get; set; }
        /// <summary>
        /// Text of the message as the "send-sms" endpoint takes it.
        /// </summary>
        public string msg { get; set; }
        /// <summary>
        /// Fixed default external id sent with every message unless it is overwritten.
        /// </summary>
        public string externalId { get; set; } = "meus-envios-ERP360";
        public List<SmsContent> contents { get; set; } = new List<SmsContent>();
    }

    public class SmsContent
    {
        /// <summary>
        /// Each content defaults to plain text.
        /// </summary>
        public string type { get; set; } = "text";
        public string text { get; set; }
    }
}
