// Equiplano (esnfs 1.00) layout, xsd.exe style: CancelarNfseEnvio, with the members this provider's code fills. Its elements are unqualified.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Equiplano_1_00.Serializacao.CancelarNfseEnvio
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.equiplano.com.br/esnfs")]
    [XmlRoot(Namespace = "http://www.equiplano.com.br/esnfs", IsNullable = false)]
    public partial class CancelarNfseEnvio
    {
        /// <summary>
        /// Unqualified means that prestador and its children are written without a namespace, even
        /// though the root is in the esnfs namespace. The tipos namespace of
        /// tcIdentificacaoPrestador is not applied to them.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tcIdentificacaoPrestador prestador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nrNfse { get; set; }
        /// <summary>
        /// Both strings are left out when null, so a request without a reason writes no
        /// dsMotivoCancelamento element.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string dsMotivoCancelamento { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.equiplano.com.br/esnfs/tipos")]
    public partial class tcIdentificacaoPrestador
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string nrInscricaoMunicipal { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string cnpj { get; set; }
        /// <summary>
        /// idEntidade is the third key of the provider next to the municipal registration and the
        /// CNPJ, and the same three appear in every Equiplano request.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string idEntidade { get; set; }
    }
}
