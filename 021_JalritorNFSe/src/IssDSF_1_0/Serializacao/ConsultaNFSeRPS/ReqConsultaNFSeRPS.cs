// DSF layout (ReqConsultaNFSeRPS), xsd.exe style, with the members this provider's code fills.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.IssDSF_1_0.Serializacao.ConsultaNFSeRPS
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://localhost:8080/WsNFe2/lote")]
    [XmlRoot(Namespace = "http://localhost:8080/WsNFe2/lote", IsNullable = false)]
    public partial class ReqConsultaNFSeRPS
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public ReqConsultaNFSeRPSCabecalho Cabecalho { get; set; }
        /// <summary>
        /// Lote holds the RPS list and, like the header, is written without a namespace.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tpLoteConsultaNFSe Lote { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://localhost:8080/WsNFe2/lote")]
    public partial class ReqConsultaNFSeRPSCabecalho
    {
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public uint CodCidade { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string CPFCNPJRemetente { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public bool transacao { get; set; }
        /// <summary>
        /// No constructor here presets Versao, as the cancellation and batch-query headers do, so
        /// its value comes from whoever fills the header.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public long Versao { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://localhost:8080/WsNFe2/tp")]
    public partial class tpLoteConsultaNFSe
    {
        /// <summary>
        /// Written as a RPSConsulta wrapper holding one RPS element per entry, unlike the
        /// cancellation Lote, whose Nota elements repeat with no wrapper.
        /// </summary>
        [XmlArray(Form = XmlSchemaForm.Unqualified)]
        [XmlArrayItem("RPS", IsNullable = false, Form = XmlSchemaForm.Unqualified)]
        public tpRPSConsultaNFSe[] RPSConsulta { get; set; }
        /// <summary>
        /// Id is an attribute of the Lote element, not a child.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://localhost:8080/WsNFe2/tp")]
    public partial class tpRPSConsultaNFSe
    {
        /// <summary>
        /// Text, so any padding the caller applies is kept.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string InscricaoMunicipalPrestador { get; set; }
        /// <summary>
        /// A long is written as plain digits, without leading zeros.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public long NumeroRPS { get; set; }
        /// <summary>
        /// A byte, so only 0 to 255 can be set.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public byte SeriePrestacao { get; set; }
    }
}
