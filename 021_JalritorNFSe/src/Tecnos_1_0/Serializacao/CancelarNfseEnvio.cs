// Tecnos (ABRASF 2.01) layout, xsd.exe style with nested anonymous types: CancelarNfseEnvio, with the members this provider's code fills.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Tecnos_1_0.Serializacao.CancelarNfseEnvio
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class CancelarNfseEnvio
    {
        /// <summary>
        /// Pedido holds the single InfPedidoCancelamento; if it is left null the serializer writes
        /// an empty CancelarNfseEnvio root with no Pedido element.
        /// </summary>
        public CancelarNfseEnvioPedido Pedido { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class CancelarNfseEnvioPedido
    {
        public CancelarNfseEnvioPedidoInfPedidoCancelamento InfPedidoCancelamento { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class CancelarNfseEnvioPedidoInfPedidoCancelamento
    {
        public CancelarNfseEnvioPedidoInfPedidoCancelamentoIdentificacaoNfse IdentificacaoNfse { get; set; }
        /// <summary>
        /// CodigoCancelamento is a byte, so it is always written (0 when never set) and only values
        /// 0 to 255 fit.
        /// </summary>
        public byte CodigoCancelamento { get; set; }
        public string MotivoCancelamento { get; set; }
        /// <summary>
        /// Written as an attribute named Id on InfPedidoCancelamento; a null Id leaves the
        /// attribute out.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class CancelarNfseEnvioPedidoInfPedidoCancelamentoIdentificacaoNfse
    {
        /// <summary>
        /// Numero, InscricaoMunicipal and CodigoMunicipio are value types, so each is always
        /// written, as 0 when unset.
        /// </summary>
        public ulong Numero { get; set; }
        public CancelarNfseEnvioPedidoInfPedidoCancelamentoIdentificacaoNfseCpfCnpj CpfCnpj { get; set; }
        public ulong InscricaoMunicipal { get; set; }
        public uint CodigoMunicipio { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class CancelarNfseEnvioPedidoInfPedidoCancelamentoIdentificacaoNfseCpfCnpj
    {
        /// <summary>
        /// As a ulong the Cnpj is written as a plain number without leading zeros, so
        /// 01234567000189 goes out as 1234567000189.
        /// </summary>
        public ulong Cnpj { get; set; }
    }
}
