// ISS SJP (ABRASF 1.0, v03) layout, xsd.exe style: servico_consultar_nfse_rps_envio_v03.xsd and the types it carries, with the members this provider's code fills.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.IssSJP_1_0.Serializacao.servico_consultar_nfse_rps_envio
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://nfe.sjp.pr.gov.br/servico_consultar_nfse_rps_envio_v03.xsd")]
    [XmlRoot(Namespace = "http://nfe.sjp.pr.gov.br/servico_consultar_nfse_rps_envio_v03.xsd", IsNullable = false)]
    public partial class ConsultarNfseRpsEnvio
    {
        /// <summary>
        /// Neither property is marked nullable, so a null one is left out of the XML rather than
        /// written as an empty element. Both child types carry the tipos_v03 namespace, not the
        /// root's.
        /// </summary>
        public tcIdentificacaoRps IdentificacaoRps { get; set; }
        public tcIdentificacaoPrestador Prestador { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://nfe.sjp.pr.gov.br/tipos_v03.xsd")]
    public partial class tcIdentificacaoRps
    {
        public string Numero { get; set; }
        public string Serie { get; set; }
        /// <summary>
        /// Tipo is a value type with no Specified flag, so it is always written, and comes out as 0
        /// when it was never set.
        /// </summary>
        public sbyte Tipo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://nfe.sjp.pr.gov.br/tipos_v03.xsd")]
    public partial class tcIdentificacaoPrestador
    {
        public string Cnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }
}
