// WebISS 1.0 (ABRASF 1.0) layout, xsd.exe style: servico_cancelar_nfse_envio.xsd and the types it carries, with the members this provider's code fills.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.WebISS_1_0.Serializacao.servico_cancelar_nfse_envio
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd", IsNullable = false)]
    public partial class CancelarNfseEnvio
    {
        /// <summary>
        /// The root element carries only this request; XmlSerializer writes it as a Pedido child in
        /// the ABRASF namespace set on the class, and a null value leaves the element out.
        /// </summary>
        public tcPedidoCancelamento Pedido { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd")]
    public partial class tcPedidoCancelamento
    {
        public tcInfPedidoCancelamento InfPedidoCancelamento { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd")]
    public partial class tcInfPedidoCancelamento
    {
        public tcIdentificacaoNfse IdentificacaoNfse { get; set; }
        /// <summary>
        /// Elements are written in declaration order, so CodigoCancelamento follows
        /// IdentificacaoNfse inside InfPedidoCancelamento.
        /// </summary>
        public string CodigoCancelamento { get; set; }
        /// <summary>
        /// XmlAttribute writes Id on the InfPedidoCancelamento start tag instead of as a child
        /// element, and a null Id leaves the attribute out.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd")]
    public partial class tcIdentificacaoNfse
    {
        public string Numero { get; set; }
        public string Cnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
        /// <summary>
        /// A non-nullable int with no Specified companion is always serialized, so an unset code
        /// goes out as 0.
        /// </summary>
        public int CodigoMunicipio { get; set; }
    }
}
