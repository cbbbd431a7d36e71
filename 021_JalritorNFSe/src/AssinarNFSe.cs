using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Xml;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e
{
    /// <summary>
    /// Signs service invoice XML with the given certificate, choosing the signing routine by the
    /// provider set on the service. Each tag in the list is signed in turn on the same document.
    /// </summary>
    internal class AssinarNFSe
    {
        #region Campos
        private readonly X509Certificate2 _certificado;
        private readonly TipoServicoNFSe _tipoServicoNfse;
        private readonly SIS_ServicoNFSe _servicoNFSe;
        #endregion Campos

        #region Construtor
        internal AssinarNFSe(X509Certificate2 certificado, TipoServicoNFSe tipoServicoNfse, SIS_ServicoNFSe servicoNFSe = null)
        {
            _certificado = certificado;
            _tipoServicoNfse = tipoServicoNfse;
            _servicoNFSe = servicoNFSe;
        }
        #endregion Construtor

        #region Métodos
        /// <summary>
        /// Any failure while validating or signing is rethrown with a fixed message, so the
        /// original exception and its message are lost to the caller.
        /// </summary>
        internal XmlDocument Assinar(XmlDocument docXML, List<string> tagAssinatura, string atributoAssinatura = "id")
        {
            try
            {
                docXML = AssinarNFSe_EnviarLoteRPSEnvio(docXML, tagAssinatura, atributoAssinatura);
            }
            catch (Exception)
            {
                throw new NotImplementedException("Não foi possível assinar o arquivo!");
            }

            return docXML;
        }

        private XmlDocument AssinarNFSe_EnviarLoteRPSEnvio(XmlDocument doc, List<string> tagAssinatura, string atributoAssinatura)
        {
            // Validation runs before any signing, so a missing or repeated tag fails before the
            // document is changed.
            ValidaTAG(doc, tagAssinatura, atributoAssinatura);

            foreach (var tag in tagAssinatura)
            {
                AssinarXml(ref doc, tag, atributoAssinatura);
            }

            return doc;
        }

        private void AssinarXml(ref XmlDocument doc, string tagAssinatura, string atributoAssinatura)
        {
            // With no service given, the plain enveloped signature is used. With a service set,
            // only the two providers checked below sign anything, and any other provider leaves
            // the document unsigned.
            if (_servicoNFSe == null)
            {
                AssinarXmlNfe(ref doc, tagAssinatura, atributoAssinatura);
            }
            else
            {
                if (_servicoNFSe.Provedor == Provedor.Tecnos_1_0)
                {
                    AssinarXmlNfeSobrescrito(ref doc, tagAssinatura, atributoAssinatura);
                }
                if (_servicoNFSe.Provedor == Provedor.Softplan_1_0)
                {
                    AssinarXmlNFSeXMLDSIG(ref doc, tagAssinatura, atributoAssinatura);
                }
            }
        }

        /// <summary>
        /// Builds one enveloped signature per matching element, referencing the element's id
        /// attribute when one matches the attribute name (compared ignoring case).
        /// </summary>
        private void AssinarXmlNfe(ref XmlDocument doc, string tagAssinatura, string atributoAssinatura)
        {
            var cont = 0;
            Reference reference = null;
            //Leio o arquivo XML para gerar o "pacote" da assinatura
            var tags = doc.GetElementsByTagName(tagAssinatura);
            foreach (XmlNode node in tags)
            {
                //Passa o certificado e a tag onde esta a assinatura
                var xml = new SignedXml((XmlElement)node);
                //Atribui o certificado a "chave" do node - Assinatura
                xml.SigningKey = _certificado.PrivateKey;

                //Cria a referencia a URI atraves do node
                reference = new Reference("");

                //Converte os atributos para um tipo de collection
                var atributo = node.Attributes;
                //Percorre os atributos para pegar o ID atraves do URI
                foreach (XmlAttribute id in atributo)
                {
                    if (id.Name.Equals(atributoAssinatura, StringComparison.CurrentCultureIgnoreCase))
                    {
                        reference.Uri = "#" + id.InnerText;
                    }
                }
                //Adiciona o envelope no XML pelo node
                var tr = new XmlDsigEnvelopedSignatureTransform();
                reference.AddTransform(tr);

                var c14 = new XmlDsigC14NTransform();
                reference.AddTransform(c14);

                xml.AddReference(reference);

                //Cria o "dependente" Chave de Informação passando o certificado
                var ki = new KeyInfo();
                ki.AddClause(new KeyInfoX509Data(_certificado));
                xml.KeyInfo = ki;
                //Compila a assinatura
                xml.ComputeSignature();
                //Grava o a assinatura na variavel XML para anexar ao XML.
                var xmlDigitalSignature = xml.GetXml();
                //Anexa a tag da Assinatura ao XML, de acordo com o Node pai dentro do XML (No caso NFSe)
                //Caso o Node seja parte da tag assinatura e não seja a tag raiz, deve-se ajustar o código em seguida. 
                if (node.ParentNode.Name.Contains("#document"))
                    node.AppendChild(doc.ImportNode(xmlDigitalSignature, true));
                else
                    doc.GetElementsByTagName(node.ParentNode.Name).Item(cont).AppendChild(doc.ImportNode(xmlDigitalSignature, true));

                cont++;
            }
        }

        /// <summary>
        /// Signs the whole document rather than an id-referenced element: each pass loads a fresh
        /// copy of the current XML and signs its root, then appends the signature to the live
        /// document.
        /// </summary>
        public void AssinarXmlNFSeXMLDSIG(ref XmlDocument doc, string tagAssinatura, string atributoAssinatura)
        {
            var cont = 0;
            Reference reference = null;
            //Leio o arquivo XML para gerar o "pacote" da assinatura
            var tags = doc.GetElementsByTagName(tagAssinatura);

            foreach (XmlNode node in tags)
            {
                // Adaptacao para provedores que nao utilizam o ID no momento de assinar a NFS-e.
                //Deve-se gerar o objeto do tipo documento, para assinar o xml inteiro

                XmlDocument xmlDoc = new XmlDocument();
                // Whitespace is kept on the copy so the digest is computed over the same text that
                // stays in the document.
                xmlDoc.PreserveWhitespace = true;
                xmlDoc.LoadXml(doc.InnerXml);

                XmlNamespaceManager nsmgr = new XmlNamespaceManager(xmlDoc.NameTable);
                nsmgr.AddNamespace("ds", "https://www.w3.org/2000/09/xmldsig#");
                XmlElement elemento = xmlDoc.DocumentElement;

                SignedXml signedXml = new SignedXml(elemento);
                KeyInfo keyInfo = new KeyInfo();

                // The public key value is written into KeyInfo as well as the certificate. A key
                // that is neither RSA nor DSA fails the DSA cast here.
                if (_certificado.PrivateKey is RSA)
                {
                    keyInfo.AddClause(new RSAKeyValue((RSA)_certificado.PrivateKey));
                }
                else
                {
                    keyInfo.AddClause(new DSAKeyValue((DSA)_certificado.PrivateKey));
                }

                keyInfo.AddClause(new KeyInfoX509Data(_certificado));
                signedXml.KeyInfo = keyInfo;
                signedXml.SigningKey = _certificado.PrivateKey;

                reference = new Reference("");
                XmlDsigEnvelopedSignatureTransform env = new XmlDsigEnvelopedSignatureTransform();
                XmlDsigC14NTransform c14 = new XmlDsigC14NTransform();
                reference.AddTransform(env);
                reference.AddTransform(c14);

                signedXml.AddReference(reference);
                signedXml.ComputeSignature();

                // Anexar assinatura
                XmlElement xmlDigitalSignature = signedXml.GetXml();
                if (node.ParentNode.Name.Contains("#document"))
                {
                    node.AppendChild(doc.ImportNode(xmlDigitalSignature, true));
                } 
                else
                {
                    doc.GetElementsByTagName(node.ParentNode.Name).Item(cont).AppendChild(doc.ImportNode(xmlDigitalSignature, true));
                }

                cont++;
            }
        }

        /// <summary>
        /// Same steps as the plain routine, but uses the subclass that also finds references by an
        /// Id attribute. The signature always goes under the parent located by name and index, even
        /// when the signed tag is the root.
        /// </summary>
        private void AssinarXmlNfeSobrescrito(ref XmlDocument doc, string tagAssinatura, string atributoAssinatura)
        {
            var cont = 0;
            Reference reference = null;
            //Leio o arquivo XML para gerar o "pacote" da assinatura
            var tags = doc.GetElementsByTagName(tagAssinatura);
            foreach (XmlNode node in tags)
            {
                //Passa o certificado e a tag onde esta a assinatura
                var xml = new SignedXmlSobrescrito((XmlElement)node);
                //Atribui o certificado a "chave" do node - Assinatura
                xml.SigningKey = _certificado.PrivateKey;

                //Cria a referencia a URI atraves do node
                reference = new Reference("");

                //Converte os atributos para um tipo de collection
                var atributo = node.Attributes;
                //Percorre os atributos para pegar o ID atraves do URI
                foreach (XmlAttribute id in atributo)
                {
                    if (id.Name.Equals(atributoAssinatura, StringComparison.CurrentCultureIgnoreCase))
                    {
                        reference.Uri = "#" + id.InnerText;
                    }
                }
                //Adiciona o envelope no XML pelo node
                var tr = new XmlDsigEnvelopedSignatureTransform();
                reference.AddTransform(tr);

                var c14 = new XmlDsigC14NTransform();
                reference.AddTransform(c14);

                xml.AddReference(reference);

                //Cria o "dependente" Chave de Informação passando o certificado
                var ki = new KeyInfo();
                ki.AddClause(new KeyInfoX509Data(_certificado));
                xml.KeyInfo = ki;
                //Compila a assinatura
                xml.ComputeSignature();
                //Grava o a assinatura na variavel XML para anexar ao XML.
                var xmlDigitalSignature = xml.GetXml();
                //Anexa a tag da Assinatura ao XML, de acordo com o Node pai dentro do XML (No caso NFSe)
                doc.GetElementsByTagName(node.ParentNode.Name).Item(cont).AppendChild(doc.ImportNode(xmlDigitalSignature, true));

                cont++;
            }
        }
        #endregion Métodos

        #region Validações
        /// <summary>
        /// Throws if the list is empty. With an empty attribute name it checks nothing further.
        /// Otherwise each tag must occur exactly once and carry the attribute once, compared
        /// case-sensitively, unlike the signing loops.
        /// </summary>
        private void ValidaTAG(XmlDocument doc, List<string> tagAssinatura, string tagAtributoId)
        {
            if (tagAssinatura.Count == 0)
                throw new NFSeCustomException("Tag de assinatura invalida");

            if (tagAtributoId.Equals(""))
                return;

            foreach (var ta in tagAssinatura)
            {
                //Verifica se tem a(s) TAG(s) no XML passado no param.
                var cont = doc.GetElementsByTagName(ta).Count;
                if (cont == 0)
                    throw new NFSeCustomException($"Tag de assinatura {ta} inexistente");

                if (cont > 1)
                    throw new NFSeCustomException($"Tag de assinatura {ta} deve ser única");

                //Verifica se a TAG de assinatura tem atributos
                if (!string.IsNullOrEmpty(tagAtributoId))
                {
                    cont = 0;
                    var tags = doc.GetElementsByTagName(ta);
                    foreach (XmlNode node in tags)
                    {
                        //Verifica se a TAG tem o atributo Id
                        var atributo = node.Attributes;
                        foreach (XmlAttribute atr in atributo)
                        {
                            if (atr.Name == tagAtributoId)
                                cont++;
                        }

                        if (cont == 0)
                            throw new NFSeCustomException($"Atributo {tagAtributoId} da tag de assinatura inexistente");
                        if (cont > 1)
                            throw new NFSeCustomException($"Atributo {tagAtributoId} da tag de assinatura deve ser único");
                    }
                }
            }
        }
        #endregion Validações
        /// <summary>
        /// Falls back to an XPath search on a plain Id attribute when the base lookup finds no
        /// element for the reference id.
        /// </summary>
        public class SignedXmlSobrescrito : SignedXml
        {
            public SignedXmlSobrescrito(XmlDocument xml) : base(xml)
            {
            }

            public SignedXmlSobrescrito(XmlElement xmlElement) : base(xmlElement)
            {
            }

            public override XmlElement GetIdElement(XmlDocument doc, string id)
            {
                var elem = base.GetIdElement(doc, id);
                if (elem == null)
                {
                    var nsManager = new XmlNamespaceManager(doc.NameTable);
                    nsManager.AddNamespace("wsu", "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-utility-1.0.xsd");
                    // The id is placed inside the XPath string as is, so an id containing a double
                    // quote breaks the query.
                    elem = doc.SelectSingleNode("//*[@Id=\"" + id + "\"]", nsManager) as XmlElement;
                }
                return elem;
            }
        }
    }
}
