/*
 * Wraps a Zenvia reply under sendSmsResponse, which the constructor creates empty so it starts
 * non-null.
 */
namespace Jalritor.Integracoes.MensagemInstantanea.Zenvia.Model
{
    public class SendSmsResponses
    {
        public SendSmsResponses()
        {
            sendSmsResponse = new SMSResponse();
        }
        public SMSResponse sendSmsResponse { get; set; }
    }
}
