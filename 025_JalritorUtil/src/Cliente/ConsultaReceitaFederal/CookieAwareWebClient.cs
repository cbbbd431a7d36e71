/*
 * A WebClient that attaches the caller's CookieContainer to each HTTP request it creates, so
 * cookies received in one response go out again with later requests. SetCookieContainer swaps the
 * container for requests made after the call. Each request also asks for keep-alive over HTTP/1.0,
 * and any failure while creating it becomes a generic exception that drops the original.
 */
using System;
using System.Net;
using System.Web;
using Newtonsoft.Json;
using System.Xml.Serialization;

namespace Jalritor.Util.Cliente.ConsultaReceitaFederal
{
    class CookieAwareWebClient : WebClient
    {
        private CookieContainer _mContainer;

        public CookieAwareWebClient(CookieContainer container)
        {
            _mContainer = container;
        }

        public void SetCookieContainer(CookieContainer container)
        {
            _mContainer = container;
        }

        protected override WebRequest GetWebRequest(Uri address)
        {
            try
            {
                WebRequest wr = base.GetWebRequest(address);
                // Only HttpWebRequest instances get the cookie and connection settings; other
                // request types are returned unchanged.
                if (wr is HttpWebRequest)
                {
                    ((HttpWebRequest)wr).CookieContainer = _mContainer;
                    ((HttpWebRequest)wr).KeepAlive = true;
                    ((HttpWebRequest)wr).ProtocolVersion = HttpVersion.Version10;
                }
                return wr;
            }
            catch (Exception)
            {
                throw new Exception("Não foi possivel estabelecer comunicação com os servidores da receita federal. Tente novamente mais tarde.");
            }
        }
    }
}
