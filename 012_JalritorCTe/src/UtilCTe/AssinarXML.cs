using System;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Xml;

namespace Jalritor.CT_e.UtilCTe
{
    /// <summary>
    /// XML digital signature of the layout documents (XMLDSIG, enveloped, RSA-SHA1, C14N) with the
    /// company's certificate.
    /// </summary>
    public static class AssinarXML
    {
        /// <summary>
        /// Signs the first element named <paramref name="tagAssinatura"/> (infCte, infEvento) through
        /// its Id attribute and returns the Signature element; the caller places it in the document.
        /// </summary>
        public static XmlElement AssinarXmlCte(XmlDocument xml, string tagAssinatura, X509Certificate2 certificado)
        {
            if (certificado == null) throw new Exception("Certificado digital não informado!");
            if (!certificado.HasPrivateKey) throw new Exception("O certificado digital não possui chave privada!");

            var elementos = xml.GetElementsByTagName(tagAssinatura);
            if (elementos.Count == 0) throw new Exception(string.Format("A tag {0} não foi localizada no XML!", tagAssinatura));

            var id = ((XmlElement)elementos[0]).GetAttribute("Id");

            var signedXml = new SignedXml(xml) { SigningKey = certificado.PrivateKey };
            signedXml.SignedInfo.SignatureMethod = SignedXml.XmlDsigRSASHA1Url;

            var reference = new Reference("#" + id) { DigestMethod = SignedXml.XmlDsigSHA1Url };
            reference.AddTransform(new XmlDsigEnvelopedSignatureTransform());
            reference.AddTransform(new XmlDsigC14NTransform());
            signedXml.AddReference(reference);

            var keyInfo = new KeyInfo();
            keyInfo.AddClause(new KeyInfoX509Data(certificado));
            signedXml.KeyInfo = keyInfo;

            signedXml.ComputeSignature();

            return (XmlElement)xml.ImportNode(signedXml.GetXml(), true);
        }
    }
}
