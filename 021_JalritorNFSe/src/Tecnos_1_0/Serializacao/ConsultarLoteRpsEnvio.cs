// Tecnos (ABRASF 2.01) layout, xsd.exe style with nested anonymous types: ConsultarLoteRpsEnvio, with the members this provider's code fills.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.Tecnos_1_0.Serializacao.ConsultarLoteRpsEnvio
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/nfse.xsd", IsNullable = false)]
    public partial class ConsultarLoteRpsEnvio
    {
        /// <summary>
        /// Prestador and Protocolo are written under the ConsultarLoteRpsEnvio root; a null
        /// Prestador is left out.
        /// </summary>
        public ConsultarLoteRpsEnvioPrestador Prestador { get; set; }
        /// <summary>
        /// Protocolo is a string, so it is sent exactly as given, leading zeros included; null
        /// omits the element.
        /// </summary>
        public string Protocolo { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class ConsultarLoteRpsEnvioPrestador
    {
        public ConsultarLoteRpsEnvioPrestadorCpfCnpj CpfCnpj { get; set; }
        /// <summary>
        /// InscricaoMunicipal is a uint: it is always written, 0 when unset, and at most
        /// 4294967295.
        /// </summary>
        public uint InscricaoMunicipal { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/nfse.xsd")]
    public partial class ConsultarLoteRpsEnvioPrestadorCpfCnpj
    {
        /// <summary>
        /// A numeric Cnpj is written without leading zeros.
        /// </summary>
        public ulong Cnpj { get; set; }
    }
}
