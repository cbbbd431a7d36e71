// Equiplano (esnfs 1.00) layout, xsd.exe style: ConsultarLoteRpsEnvio, with the members this provider's code fills. Its elements are unqualified.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Equiplano_1_00.Serializacao.ConsultarLoteRpsEnvio
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.equiplano.com.br/esnfs")]
    [XmlRoot(Namespace = "http://www.equiplano.com.br/esnfs", IsNullable = false)]
    public partial class ConsultarLoteRpsEnvio
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcIdentificacaoPrestadorLoteRps prestador { get; set; }
        /// <summary>
        /// Item is written as nrLoteRps or as nrProtocolo, depending on ItemElementName. nrLoteRps
        /// is typed as the schema integer type while the property stays a string.
        /// </summary>
        [XmlElement("nrLoteRps", typeof(string), Form = XmlSchemaForm.Unqualified, DataType = "integer")]
        [XmlElement("nrProtocolo", typeof(string), Form = XmlSchemaForm.Unqualified)]
        [XmlChoiceIdentifier("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// Set this together with Item. Its default is nrLoteRps, the first member, so a protocol
        /// number left with the default is sent as a lot number.
        /// </summary>
        [XmlIgnore]
        public ItemChoiceType ItemElementName { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.equiplano.com.br/esnfs/tipos")]
    public partial class tcIdentificacaoPrestadorLoteRps
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nrInscricaoMunicipal { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string cnpj { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string idEntidade { get; set; }
    }

    /// <summary>
    /// The member names must match the XmlElement names on Item, because the serializer writes them
    /// as the element name.
    /// </summary>
    [Serializable]
    [XmlType(Namespace = "http://www.equiplano.com.br/esnfs", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        nrLoteRps,
        nrProtocolo
    }
}
