using System;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Xml;

namespace Evvavex.DigitalSignature.X509Certificates
{
    /// <summary>
    /// XML digital signature of the fiscal layout documents (XMLDSIG, enveloped, RSA-SHA1, C14N) with the
    /// company's certificate; the NF-e, CT-e and MDF-e signers hand on to it.
    /// </summary>
    public static class AssinaturaXml
    {
        /// <summary>
        /// Signs the first element named <paramref name="tagAssinatura"/> (infNFe, infCte, infMDFe, infEvento...)
        /// through its Id attribute and returns the Signature element; the caller places it in the document.
        /// </summary>
        public static XmlElement Assinar(XmlDocument xml, string tagAssinatura, X509Certificate2 certificado)
        {
            if (certificado == null) throw new Exception("Certificado digital não informado!");
            if (!certificado.HasPrivateKey) throw new Exception("O certificado digital não possui chave privada!");

            var elementos = xml.GetElementsByTagName(tagAssinatura);
            if (elementos.Count == 0) throw new Exception(string.Format("A tag {0} não foi localizada no XML!", tagAssinatura));

            var elemento = (XmlElement)elementos[0];
            var id = elemento.GetAttribute("Id");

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
