// SpeedGov (ABRASF 1.0) layout, xsd.exe style: consultar_lote_rps_envio_v1.xsd and the types it carries, with the members this provider's code fills.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.SpeedGov_1_0.Serializacao.consultar_lote_rps_envio_v1
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://ws.speedgov.com.br/consultar_lote_rps_envio_v1.xsd")]
    [XmlRoot(Namespace = "http://ws.speedgov.com.br/consultar_lote_rps_envio_v1.xsd", IsNullable = false)]
    public partial class ConsultarLoteRpsEnvio
    {
        public tcIdentificacaoPrestador Prestador { get; set; }
        public string Protocolo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://ws.speedgov.com.br/tipos_v1.xsd")]
    public partial class tcIdentificacaoPrestador
    {
        public string Cnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }
}
