/*
 * Root wrapper whose sendSmsRequest is created up front, so EnviarSMS can set to and msg directly.
 */
using Jalritor.Util;

namespace Jalritor.Integracoes.MensagemInstantanea.Zenvia.Model
{
    public class sendSmsRequests
    {
        public sendSmsRequests()
        {
            sendSmsRequest = new SMS();            
        }

        public SMS sendSmsRequest { get; set; }        
    }
}
