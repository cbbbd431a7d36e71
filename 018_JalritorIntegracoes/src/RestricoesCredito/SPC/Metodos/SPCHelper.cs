/*
 * Turns a SOAP fault returned by SPC into an exception.
 */
using Jalritor.Integracoes.RestricoesCredito.SPC.Model;
using Evvavex.Serialization.Xml;
using System;
using System.Web.Services.Protocols;
using System.Xml;

namespace Jalritor.Integracoes.RestricoesCredito.SPC.Metodos
{
    internal class SPCHelper
    {
        /// <summary>
        /// This method never returns normally. It loads the text as XML, deserializes it into
        /// Envelope and throws an Exception carrying faultstring. An XML or deserialization failure
        /// is rethrown as a new Exception with that failure's message. A reply without Body or
        /// Fault ends in a NullReferenceException when faultstring is read.
        /// </summary>
        internal static string TratarErro(string exception, bool retornarErroComoString = false)
        {
            Envelope envelope;
            XmlDocument xmlDocument = new XmlDocument();
            try
            {
                xmlDocument.LoadXml(exception);
                envelope = XmlHelper.Deserialize<Envelope>(xmlDocument);
            }
            catch(Exception ex)
            { throw new Exception(ex.Message); }
           
            throw new Exception(envelope.Body.Fault.faultstring);
        }
    }
}
