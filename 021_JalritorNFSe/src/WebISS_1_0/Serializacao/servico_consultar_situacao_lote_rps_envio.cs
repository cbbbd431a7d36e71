// WebISS 1.0 (ABRASF 1.0) layout, xsd.exe style: servico_consultar_situacao_lote_rps_envio.xsd and the types it carries, with the members this provider's code fills.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.WebISS_1_0.Serializacao.servico_consultar_situacao_lote_rps_envio
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd")]
    [XmlRoot(Namespace = "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd", IsNullable = false)]
    public partial class ConsultarSituacaoLoteRpsEnvio
    {
        public tcIdentificacaoPrestador Prestador { get; set; }
        public string Protocolo { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://www.abrasf.org.br/ABRASF/arquivos/nfse.xsd")]
    public partial class tcIdentificacaoPrestador
    {
        public string Cnpj { get; set; }
        public string InscricaoMunicipal { get; set; }
    }
}
