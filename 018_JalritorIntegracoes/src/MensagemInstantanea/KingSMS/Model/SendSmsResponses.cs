/*
 * KingSMS reply: status "success" means sent, and otherwise cause holds the reason.
 */
namespace Jalritor.Integracoes.MensagemInstantanea.KingSMS.Model
{
    public class SendSmsResponses
    {
        public string status { get; set; }
        public string cause { get; set; }  
    }
}
