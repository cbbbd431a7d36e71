// DSF layout (ReqCancelamentoNFSe), xsd.exe style, with the members this provider's cancellation fills.
using System;
using System.Xml.Schema;
using System.Xml.Serialization;

namespace Jalritor.NFS_e.IssDSF_1_0.Serializacao.CancelamentoNFSe
{
    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://localhost:8080/WsNFe2/lote")]
    [XmlRoot(Namespace = "http://localhost:8080/WsNFe2/lote", IsNullable = false)]
    public partial class ReqCancelamentoNFSe
    {
        /// <summary>
        /// Unqualified form writes Cabecalho, Lote and the elements below them with no namespace,
        /// though the root sits in the lote namespace.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public ReqCancelamentoNFSeCabecalho Cabecalho { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public tpLoteCancelamento Lote { get; set; }
    }

    [Serializable]
    [XmlType(AnonymousType = true, Namespace = "http://localhost:8080/WsNFe2/lote")]
    public partial class ReqCancelamentoNFSeCabecalho
    {
        /// <summary>
        /// CancelarNFSe fills it through Convert.ToUInt16, so only 0 to 65535 arrives here.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public uint CodCidade { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string CPFCNPJRemetente { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public bool transacao { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public long Versao { get; set; }

        /// <summary>
        /// Versao is preset to 1, and CancelarNFSe leaves it so.
        /// </summary>
        public ReqCancelamentoNFSeCabecalho()
        {
            Versao = 1L;
        }
    }

    [Serializable]
    [XmlType(Namespace = "http://localhost:8080/WsNFe2/tp")]
    public partial class tpLoteCancelamento
    {
        /// <summary>
        /// Each note is a Nota element repeated directly inside Lote, with no wrapper; CancelarNFSe
        /// puts one there.
        /// </summary>
        [XmlElement("Nota", Form = XmlSchemaForm.Unqualified)]
        public tpNotaCancelamentoNFSe[] Nota { get; set; }
        /// <summary>
        /// Written as the Id attribute that the signer references, e.g. L123.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
    }

    [Serializable]
    [XmlType(Namespace = "http://localhost:8080/WsNFe2/tp")]
    public partial class tpNotaCancelamentoNFSe
    {
        /// <summary>
        /// Holds the registration without hyphens, left-padded to nine digits.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string InscricaoMunicipalPrestador { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public long NumeroNota { get; set; }
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string CodigoVerificacao { get; set; }
        /// <summary>
        /// Free text: the typed reason or the enum's description.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string MotivoCancelamento { get; set; }
        /// <summary>
        /// N plus the invoice number; the signer is given only Lote, so this Id is no signature
        /// reference.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
    }
}
