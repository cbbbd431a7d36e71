/*
 * Wraps one SMS under sendSmsRequest, which the constructor creates so it starts non-null.
 */
namespace Jalritor.Integracoes.MensagemInstantanea.Zenvia.Model
{
    public class SendSmsRequests
    {
        public SendSmsRequests()
        {
            sendSmsRequest = new SMS();
        }

        public SMS sendSmsRequest { get; set; }
    }
}
