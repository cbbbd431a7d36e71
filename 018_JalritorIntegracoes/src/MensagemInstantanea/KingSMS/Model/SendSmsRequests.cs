/*
 * Typed shape of a KingSMS send request. acao is fixed at "sendsms" and writes through its private
 * setter are ignored.
 */
namespace Jalritor.Integracoes.MensagemInstantanea.KingSMS.Model
{
    public class SendSmsRequests
    {     
        public string acao
        {
            get { return "sendsms"; }
            private set { }
        }
  
        public string login { get; set; }
        public string token { get; set; }
        public string numero { get; set; }
        public string msg { get; set; }
    }
}
