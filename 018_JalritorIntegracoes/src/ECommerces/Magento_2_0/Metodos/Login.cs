/*
 * Opens a Magento SOAP session: GetSessionID serializes the username and API key into a login
 * request, wraps it in the SOAP envelope, posts it to the given URL, checks the reply for a fault
 * and returns the deserialized response envelope.
 */
using System;
using System.Xml;
using Evvavex.Serialization.Xml;
using Jalritor.Integracoes.ECommerces.Magento_2_0.Model;
using Jalritor.Integracoes.ECommerces.Magento_2_0.Model.LoginRequest;
using Jalritor.Integracoes.ECommerces.Magento_2_0.Model.LoginResponse;
using Jalritor.Util.API;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Metodos
{
    class Login
    {
        public Envelope GetSessionID(string url, string login, string senha)
        {
            XmlDocument xmlDocument = new XmlDocument();
            Model.LoginRequest.login loginRequest = new Model.LoginRequest.login();
            Envelope loginResponseEnvelope = new Envelope();

            loginRequest.username = login;
            loginRequest.apiKey = senha;

            // Serializing to a StringWriter writes an XML declaration first, and GeraEnvelope
            // removes the document's first child before copying the rest into the body.
            System.Xml.Serialization.XmlSerializer xmlSerializer = new System.Xml.Serialization.XmlSerializer(typeof(Model.LoginRequest.login));
            using (System.IO.StringWriter textWriter = new System.IO.StringWriter())
            {
                xmlSerializer.Serialize(textWriter, loginRequest);
                xmlDocument.LoadXml(textWriter.ToString());
            }

            try
            {
                xmlDocument = Magento_2_0Helper.GeraEnvelope(xmlDocument);
                
                xmlDocument = new ComunicacaoSOAP(url).Comunicar(xmlDocument);

                Magento_2_0Helper.TrataErro(xmlDocument);

                loginResponseEnvelope = XmlHelper.Deserialize<Envelope>(xmlDocument);
            }
            catch (Exception ex)
            {
                // Any failure, including a fault found by TrataErro, surfaces with its original
                // message.
                throw new Exception(ex.Message, ex);
            }

            return loginResponseEnvelope;
        }
    }

}
