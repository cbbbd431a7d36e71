/*
 * Describes an NFS-e substitution for XmlSerializer as two nested anonymous types, NfseSubstituta
 * and NfseSubstituida, each holding only a Numero typed as object.
 */
namespace Jalritor.NFS_e.SigIss_1_03.Serializacao.Servico_nfse {
    #pragma warning disable
    using System.Xml.Serialization;

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://iss.londrina.pr.gov.br/nfse/xmlschema/v1_03")]
    public class tcSubstituicaoNfse {
        public tcSubstituicaoNfseNfseSubstituta NfseSubstituta { get; set; }
        
        public tcSubstituicaoNfseNfseSubstituida NfseSubstituida { get; set; }
    }
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://iss.londrina.pr.gov.br/nfse/xmlschema/v1_03")]
    public class tcSubstituicaoNfseNfseSubstituta {
        /// <summary>
        /// Typed as object, so a value is written with an xsi:type attribute, and an element read
        /// without one comes back as an XmlNode array, not a number.
        /// </summary>
        public object Numero { get; set; }
    }
    
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://iss.londrina.pr.gov.br/nfse/xmlschema/v1_03")]
    public class tcSubstituicaoNfseNfseSubstituida {
        public object Numero { get; set; }
    }
}
