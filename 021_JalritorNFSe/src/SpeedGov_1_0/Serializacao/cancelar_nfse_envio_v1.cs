// SpeedGov (ABRASF 1.0) layout, xsd.exe style: cancelar_nfse_envio_v1.xsd and the types it carries, with the members this provider's code fills.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.SpeedGov_1_0.Serializacao.cancelar_nfse_envio_v1
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://ws.speedgov.com.br/cancelar_nfse_envio_v1.xsd")]
    [XmlRoot(Namespace = "http://ws.speedgov.com.br/cancelar_nfse_envio_v1.xsd", IsNullable = false)]
    public partial class CancelarNfseEnvio
    {
        /// <summary>
        /// Written as the Pedido element in this root's own namespace, because a member's element
        /// takes the namespace of the type that declares it. Its children then move to the shared
        /// types namespace of tcPedidoCancelamento. A null Pedido leaves the element out.
        /// </summary>
        public tcPedidoCancelamento Pedido { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://ws.speedgov.com.br/tipos_v1.xsd")]
    public partial class tcPedidoCancelamento
    {
        public tcInfPedidoCancelamento InfPedidoCancelamento { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://ws.speedgov.com.br/tipos_v1.xsd")]
    public partial class tcInfPedidoCancelamento
    {
        public tcIdentificacaoNfse IdentificacaoNfse { get; set; }
        /// <summary>
        /// Held as text, so the code is written exactly as given, and a null value drops the
        /// element.
        /// </summary>
        public string CodigoCancelamento { get; set; }
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://ws.speedgov.com.br/tipos_v1.xsd")]
    public partial class tcIdentificacaoNfse
    {
        public string Numero { get; set; }
        public string Cnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
        /// <summary>
        /// A value type with no Specified flag, so it is always written, as 0 if the caller never
        /// sets it.
        /// </summary>
        public int CodigoMunicipio { get; set; }
    }
}
