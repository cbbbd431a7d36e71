using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace Jalritor.NF_e.UtilNFe
{
    /// <summary>
    /// XML digital signature of the layout documents (XMLDSIG, enveloped, RSA-SHA1, C14N) with the
    /// company's certificate.
    /// </summary>
    public static class AssinarXML
    {
        /// <summary>
        /// Signs the first element named <paramref name="tagAssinatura"/> (infNFe, infEvento...) through
        /// its Id attribute and returns the Signature element; the caller places it in the document.
        /// </summary>
        public static XmlElement AssinarXmlNfe(XmlDocument xml, string tagAssinatura, X509Certificate2 certificado)
        {
            return Evvavex.DigitalSignature.X509Certificates.AssinaturaXml.Assinar(xml, tagAssinatura, certificado);
        }
    }
}
