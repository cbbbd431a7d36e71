// Tecnos (ABRASF 2.01) layout, xsd.exe style with nested anonymous types: ConsultarNfseRpsEnvio, with the members this provider's code fills.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Tecnos_1_0.Serializacao.ConsultarNfseRpsEnvio
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class ConsultarNfseRpsEnvio
    {
        /// <summary>
        /// IdentificacaoRps and Prestador together identify the RPS being queried; a null one is
        /// left out of the XML.
        /// </summary>
        public ConsultarNfseRpsEnvioIdentificacaoRps IdentificacaoRps { get; set; }
        public ConsultarNfseRpsEnvioPrestador Prestador { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class ConsultarNfseRpsEnvioIdentificacaoRps
    {
        /// <summary>
        /// Numero and Tipo are value types, always written (0 when unset); Serie is a string and is
        /// omitted when null.
        /// </summary>
        public ulong Numero { get; set; }
        public string Serie { get; set; }
        public byte Tipo { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class ConsultarNfseRpsEnvioPrestador
    {
        public ConsultarNfseRpsEnvioPrestadorCpfCnpj CpfCnpj { get; set; }
        /// <summary>
        /// InscricaoMunicipal is a uint here, while the batch layout uses ulong, so values above
        /// 4294967295 cannot be held.
        /// </summary>
        public uint InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class ConsultarNfseRpsEnvioPrestadorCpfCnpj
    {
        /// <summary>
        /// Cnpj is numeric and carries no leading zeros in the output.
        /// </summary>
        public ulong Cnpj { get; set; }
    }
}
