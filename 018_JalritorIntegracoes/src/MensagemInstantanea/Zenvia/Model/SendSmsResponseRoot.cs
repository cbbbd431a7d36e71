/*
 * Root wrapper for the reply; sendSmsResponse starts non-null, and EnviarSMS reads its status
 * fields.
 */
using Jalritor.Util;

namespace Jalritor.Integracoes.MensagemInstantanea.Zenvia.Model
{
    public class sendSmsResponses
    {
        public sendSmsResponses()
        {
            sendSmsResponse = new SMSResponse();
        }

        public SMSResponse sendSmsResponse { get; set; }
    }
}
