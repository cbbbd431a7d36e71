/*
 * Shared SOAP plumbing for the Magento calls. GeraEnvelope puts a serialized request inside a
 * fixed SOAP envelope before it is sent, and TrataErro reads each reply as a fault envelope and
 * turns any fault into an exception. The RemoveTags methods rework reply XML as text, stripping
 * namespace declarations, prefixes and SOAP encoding attributes so the reply can be deserialized
 * into the plain model classes; each one reloads the result into the document it was given and
 * returns that same document.
 */
using System;
using System.Xml;
using Evvavex.Serialization.Xml;
using Evvavex.Util;
using Jalritor.Integracoes.ECommerces.Magento_2_0.Model;
using Jalritor.Util.API;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0.Metodos
{
    class Magento_2_0Helper
    {
     /// <summary>
     /// The input must start with its XML declaration: its first child is removed, so without one
     /// the request's root element itself would be dropped and the body left empty. The input
     /// document is modified.
     /// </summary>
     public static XmlDocument GeraEnvelope(XmlDocument xmlDocument)
        {
            XmlDocument retorno = new XmlDocument();
            string soap = string.Empty;

            soap += " <soapenv:Envelope xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\" xmlns:soapenv=\"http://schemas.xmlsoap.org/soap/envelope/\" xmlns:urn=\"urn:Magento\"> ";
            soap += " \t<soapenv:Header /> ";
            soap += " \t    <soapenv:Body> ";
            soap += " \t    </soapenv:Body> ";
            soap += " </soapenv:Envelope>";

            retorno.LoadXml(soap);

            // The template always contains this element, so the request is always copied in.
            if (retorno.GetElementsByTagName("soapenv:Body").Count > 0)
            {
                XmlNode body = retorno.GetElementsByTagName("soapenv:Body")[0];
                xmlDocument.RemoveChild(xmlDocument.FirstChild);
                body.InnerXml = xmlDocument.InnerXml;
            }
            return retorno;
        }
   /// <summary>
   /// Any reply that deserializes with a Fault throws; code 101 gets the fixed Portuguese text that
   /// Imagem.Delete looks for, and other codes report the code and fault string. The catch rewraps
   /// with the same message, so deserialization errors surface too.
   /// </summary>
   public static void TrataErro(XmlDocument xmlDocument)
        {
            try
            {
                Model.ErroResponse.Envelope erroEnvelope = XmlHelper.Deserialize<Model.ErroResponse.Envelope>(xmlDocument);

                if (erroEnvelope.Body.Fault != null)
                {
                    if (erroEnvelope.Body.Fault.faultcode.Equals("101"))
                    {
                        throw new Exception("Produto não associado ao cadastro do E-commerce." + Environment.NewLine);
                    }

                    throw new Exception("Erro [" + erroEnvelope.Body.Fault.faultcode + "] - " + erroEnvelope.Body.Fault.faultstring);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
        }
   /// <summary>
   /// Order matters: the xsi:type values and arrayType attributes still contain "ns1:", so they are
   /// removed before the bare prefix is stripped.
   /// </summary>
   public static XmlDocument RemoveTagsProdutos(XmlDocument xmlDocument)
        {
            string xmlString = xmlDocument.InnerXml;

            xmlString = xmlString.Replace(" xmlns:SOAP-ENV=\"http://schemas.xmlsoap.org/soap/envelope/\"", "");
            xmlString = xmlString.Replace(" xmlns:SOAP-ENC=\"http://schemas.xmlsoap.org/soap/encoding/\"", "");
            xmlString = xmlString.Replace(" xmlns:ns1=\"urn: Magento\"", "");
            xmlString = xmlString.Replace(" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", "");
            xmlString = xmlString.Replace(" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "");

            // Stripping the prefix here turns the prefixed encodingStyle attribute into the plain
            // one removed on the next line.
            xmlString = xmlString.Replace("SOAP-ENV:", "");
            xmlString = xmlString.Replace(" encodingStyle=\"http://schemas.xmlsoap.org/soap/encoding/\"", "");
            xmlString = xmlString.Replace(" xsi:type=\"ns1:catalogProductEntityArray\"", "");
            xmlString = xmlString.Replace(" xsi:type=\"ns1:catalogProductEntity\"", "");
            xmlString = xmlString.Replace(" xsi:type=\"xsd:string\"", "");
            xmlString = xmlString.Replace(" xsi:type=\"ns1:ArrayOfString\"", "");
            xmlString = xmlString.Replace(" xmlns:ns1=\"urn:Magento\"", "");

            // These arrays carry element counts that cannot be listed in advance, so they go
            // through RemoverTagsDinamicas.
            xmlString = RemoverTagsDinamicas(xmlString, " SOAP-ENC:arrayType=\"xsd:string[");
            xmlString = RemoverTagsDinamicas(xmlString, " SOAP-ENC:arrayType=\"ns1:catalogProductEntity[");

            //// Tenho que remover por último pois tem tags que não tem como prever a quantidade no SOAP-ENC:arrayType=\"ns1:ArrayOfString[0]\"
            xmlString = xmlString.Replace("ns1:", "");

            xmlString = xmlString.Replace(" xsi:nil=\"true\"", ""); // Resolve o problema da lista do items estar nula
            // Reloading replaces the document's whole content with the cleaned text.
            xmlDocument.LoadXml(xmlString);

            return xmlDocument;
        }
        /// <summary>
        /// Each pass finds the first remaining key, copies the 8 characters after it, filters them
        /// with SomenteNumeros into id, and removes every occurrence of key + id + ']"'. For a key
        /// followed by 12]" xsi the captured text is 12]" xsi, and the pass removes the key
        /// followed by 12]" only if id comes out as 12. The loop ends when the key no longer
        /// appears; the Substring needs at least 8 characters after the key.
        /// </summary>
        private static string RemoverTagsDinamicas(string xml, string stringChave)
        {
            int qtdCharsParaCapturar = 8;
            while (xml.Contains(stringChave))
            {
                int posFim = xml.ToString().IndexOf(stringChave) + stringChave.Length;

                string id = xml.ToString().Substring(posFim, qtdCharsParaCapturar);
                id = TextoHelper.SomenteNumeros(id);

                xml = xml.Replace(stringChave + id + "]\"", "");
            }

            return xml;
        }
   /// <summary>
   /// Same clean-up for an order list reply, with the salesOrderListEntity array counts as the
   /// varying part.
   /// </summary>
   public static XmlDocument RemoveTagsListaPedidos(XmlDocument xmlDocument)
        {
            string xmlString = xmlDocument.InnerXml;

            xmlString = xmlString.Replace(" xmlns:SOAP-ENV=\"http://schemas.xmlsoap.org/soap/envelope/\"", "");
            xmlString = xmlString.Replace(" xmlns:SOAP-ENC=\"http://schemas.xmlsoap.org/soap/encoding/\"", "");
            xmlString = xmlString.Replace(" xmlns:ns1=\"urn:Magento\"", "");
            xmlString = xmlString.Replace(" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", "");
            xmlString = xmlString.Replace(" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "");
            // This must run before the next line: once "SOAP-ENV:" is stripped, the prefixed
            // attribute no longer matches.
            xmlString = xmlString.Replace(" SOAP-ENV:encodingStyle=\"http://schemas.xmlsoap.org/soap/encoding/\"", "");
            xmlString = xmlString.Replace("SOAP-ENV:", "");
            xmlString = xmlString.Replace(" xsi:type=\"ns1:salesOrderListEntityArray\"", "");
            xmlString = xmlString.Replace(" xsi:type=\"ns1:salesOrderListEntity\"", "");
            xmlString = xmlString.Replace(" xsi:type=\"xsd:string\"", "");

            // Counts 0 to 998 are removed here; any larger count is removed by the call below.
            for (int i = 0; i < 999; i++)
            {
                xmlString = xmlString.Replace(" SOAP-ENC:arrayType=\"ns1:salesOrderListEntity[" + i.ToString() + "]\"", "");
            }
            xmlString = RemoverTagsDinamicas(xmlString, " SOAP-ENC:arrayType=\"ns1:salesOrderListEntity[");

            // Tenho que remover por último pois tem tags que não tem como prever a quantidade no SOAP-ENC:arrayType=\"ns1:ArrayOfString[0]\"
            xmlString = xmlString.Replace("ns1:", "");
            xmlDocument.LoadXml(xmlString);

            return xmlDocument;
        }
 /// <summary>
 /// Cleans a single order reply: type attributes and the item and status-history array counts go
 /// first, while they still contain "ns1:", then the prefixes and namespace declarations.
 /// </summary>
 public static XmlDocument RemoveTagsPedido(XmlDocument xmlDocument)
        {
            // Sem esta remoção quebra o Deserialize
            string xmlString = xmlDocument.InnerXml;

            xmlString = xmlString.Replace(" xsi:type=\"ns1:salesOrderEntity\"", "");
            xmlString = xmlString.Replace(" xsi:type=\"xsd:string\"", "");
            xmlString = xmlString.Replace(" xsi:type=\"ns1:salesOrderAddressEntity\"", "");
            xmlString = xmlString.Replace(" xsi:type=\"ns1:salesOrderPaymentEntity\"", "");
            xmlString = xmlString.Replace(" xsi:type=\"ns1:salesOrderItemEntity\"", "");
            xmlString = xmlString.Replace(" xsi:type=\"ns1:salesOrderStatusHistoryEntity\"", "");
            xmlString = xmlString.Replace(" xsi:type=\"ns1:salesOrderItemEntityArray\"", "");
            xmlString = xmlString.Replace(" xsi:type=\"ns1:salesOrderStatusHistoryEntityArray\"", "");

            // Item and status-history arrays are cleared here for counts below 99; any larger
            // count is removed by the calls below.
            for (int i = 0; i < 99; i++)
            {
                xmlString = xmlString.Replace(" SOAP-ENC:arrayType=\"ns1:salesOrderItemEntity[" + i.ToString() + "]\"", "");
            }

            for (int i = 0; i < 99; i++)
            {
                xmlString = xmlString.Replace(" SOAP-ENC:arrayType=\"ns1:salesOrderStatusHistoryEntity[" + i.ToString() + "]\"", "");
            }
            xmlString = RemoverTagsDinamicas(xmlString, " SOAP-ENC:arrayType=\"ns1:salesOrderItemEntity[");
            xmlString = RemoverTagsDinamicas(xmlString, " SOAP-ENC:arrayType=\"ns1:salesOrderStatusHistoryEntity[");

            xmlString = xmlString.Replace("ns1:", "");
            xmlString = xmlString.Replace("SOAP-ENV:", "");
            xmlString = xmlString.Replace(" xmlns:SOAP-ENV=\"http://schemas.xmlsoap.org/soap/envelope/\"", "");
            xmlString = xmlString.Replace(" xmlns:SOAP-ENC=\"http://schemas.xmlsoap.org/soap/encoding/\"", "");
            xmlString = xmlString.Replace(" xmlns:ns1=\"urn:Magento\"", "");
            xmlString = xmlString.Replace(" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", "");
            xmlString = xmlString.Replace(" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", "");
            // This matches only because "SOAP-ENV:" was stripped above, leaving the attribute
            // unprefixed.
            xmlString = xmlString.Replace(" encodingStyle=\"http://schemas.xmlsoap.org/soap/encoding/\"", "");

            xmlDocument.LoadXml(xmlString);

            return xmlDocument;
        }
    }
}
