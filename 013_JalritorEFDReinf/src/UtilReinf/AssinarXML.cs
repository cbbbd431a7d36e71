using System;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Xml;

namespace Jalritor.EFDReinf.UtilReinf
{
    /// <summary>
    /// XML digital signature of the EFD-Reinf events (XMLDSIG, enveloped, RSA-SHA256, C14N) with the
    /// taxpayer's certificate.
    /// </summary>
    public static class AssinarXML
    {
        /// <summary>
        /// Signs the first element named <paramref name="tagAssinatura"/> (evtInfoContri, evtFech...)
        /// through its id attribute, puts the Signature at the end of the document element (Reinf)
        /// and returns the document.
        /// </summary>
        public static XmlDocument AssinarXml(XmlDocument xml, string tagAssinatura, X509Certificate2 certificado)
        {
            if (certificado == null) throw new Exception("Certificado digital não informado!");
            if (!certificado.HasPrivateKey) throw new Exception("O certificado digital não possui chave privada!");

            var elementos = xml.GetElementsByTagName(tagAssinatura);
            if (elementos.Count == 0) throw new Exception(string.Format("A tag {0} não foi localizada no XML!", tagAssinatura));

            var id = ((XmlElement)elementos[0]).GetAttribute("id");

            var signedXml = new SignedXml(xml) { SigningKey = certificado.GetRSAPrivateKey() };
            signedXml.SignedInfo.SignatureMethod = SignedXml.XmlDsigRSASHA256Url;

            var reference = new Reference("#" + id) { DigestMethod = SignedXml.XmlDsigSHA256Url };
            reference.AddTransform(new XmlDsigEnvelopedSignatureTransform());
            reference.AddTransform(new XmlDsigC14NTransform());
            signedXml.AddReference(reference);

            var keyInfo = new KeyInfo();
            keyInfo.AddClause(new KeyInfoX509Data(certificado));
            signedXml.KeyInfo = keyInfo;

            signedXml.ComputeSignature();

            xml.DocumentElement.AppendChild(xml.ImportNode(signedXml.GetXml(), true));
            return xml;
        }
    }
}
