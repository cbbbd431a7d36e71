// DSF layout (ReqConsultaLote), xsd.exe style, with the members this provider's code fills.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.IssDSF_1_0.Serializacao.ConsultaLote
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://localhost:8080/WsNFe2/lote")]
    [XmlRoot(Namespace = "http://localhost:8080/WsNFe2/lote", IsNullable = false)]
    public partial class ReqConsultaLote
    {
        /// <summary>
        /// Unqualified, so Cabecalho and its children are written with no namespace under the
        /// lote-namespace root.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public ReqConsultaLoteCabecalho Cabecalho { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://localhost:8080/WsNFe2/lote")]
    public partial class ReqConsultaLoteCabecalho
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public uint CodCidade { get; set; }
        /// <summary>
        /// Text, so a CPF or CNPJ keeps its leading zeros.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string CPFCNPJRemetente { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public long Versao { get; set; }
        /// <summary>
        /// As a long, the batch number is written as plain digits, so leading zeros are dropped.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public long NumeroLote { get; set; }

        /// <summary>
        /// Presets Versao to 1, so a new header sends version 1 unless it is overwritten.
        /// </summary>
        public ReqConsultaLoteCabecalho()
        {
            Versao = 1L;
        }
    }
}
