// Equiplano (esnfs 1.00) layout, xsd.exe style: ConsultarNfsePorRpsEnvio, with the members this provider's code fills. Its elements are unqualified.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Equiplano_1_00.Serializacao.ConsultarNfsePorRpsEnvio
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.equiplano.com.br/esnfs")]
    [XmlRoot(Namespace = "http://www.equiplano.com.br/esnfs", IsNullable = false)]
    public partial class ConsultarNfsePorRpsEnvio
    {
        /// <summary>
        /// The RPS is identified by nrRps together with nrEmissorRps. Both are strings, and either
        /// one is left out when null.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcIdentificacaoRps rps { get; set; }
        /// <summary>
        /// prestador uses this file's own type. It is written without a namespace, as are its
        /// children.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcIdentificacaoPrestadorNfseRps prestador { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.equiplano.com.br/esnfs/tipos")]
    public partial class tcIdentificacaoRps
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nrRps { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nrEmissorRps { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.equiplano.com.br/esnfs/tipos")]
    public partial class tcIdentificacaoPrestadorNfseRps
    {
        /// <summary>
        /// These are the same three provider keys as in the other Equiplano requests, but declared
        /// in a class of this namespace only.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nrInscricaoMunicipal { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string cnpj { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string idEntidade { get; set; }
    }
}
