// Layout classes of the official EFD-Reinf evtPagtoBeneficiarioPF4010 schema (v2_01_02), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v2_01_02.evtPagtoBeneficiarioPF4010
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02")]
    public partial class List
    {
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// Both are optional children of the same root. On read, only the element present in the
        /// document is filled and the other stays null, so callers must check for null before
        /// walking either one.
        /// </summary>
        public ReinfEvtRet evtRet { get; set; }
        public ReinfEvtRetPF evtRetPF { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02")]
    public partial class ReinfEvtRet
    {
        /// <summary>
        /// Holds the processing result: a status block and the receipt details. Each is null when
        /// its element is absent.
        /// </summary>
        public ReinfEvtRetIdeRecRetorno ideRecRetorno { get; set; }
        public ReinfEvtRetInfoRecEv infoRecEv { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02")]
    public partial class ReinfEvtRetIdeRecRetorno
    {
        /// <summary>
        /// The single ideStatus block. If it is null, nothing is written inside ideRecRetorno.
        /// </summary>
        public ReinfEvtRetIdeRecRetornoIdeStatus ideStatus { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02")]
    public partial class ReinfEvtRetIdeRecRetornoIdeStatus
    {
        /// <summary>
        /// cdRetorno is a ushort, so only 0 to 65535 parse. When the element is missing, the
        /// property keeps the default 0. regOcorrs and descRetorno are read as plain strings.
        /// </summary>
        public ushort cdRetorno { get; set; }
        public string regOcorrs { get; set; }
        public string descRetorno { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02")]
    public partial class ReinfEvtRetInfoRecEv
    {
        /// <summary>
        /// These receipt fields are strings taken as is from the XML, and they stay null when their
        /// element is absent.
        /// </summary>
        public string idEv { get; set; }
        public string tpEv { get; set; }
        /// <summary>
        /// Read as an xsd:dateTime value. Text not in that format makes deserialization fail, and a
        /// missing element leaves DateTime.MinValue.
        /// </summary>
        public System.DateTime dhProcess { get; set; }
        public string hash { get; set; }
        /// <summary>
        /// The base receipt number is kept as text, which keeps any leading zeros.
        /// </summary>
        public string nrRecArqBase { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02")]
    public partial class ReinfEvtRetPF
    {
        /// <summary>
        /// An attribute of evtRetPF, not written when null.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string id { get; set; }
        /// <summary>
        /// Children are written in this order: ideEvento, ideContri, ideEstab.
        /// </summary>
        public ReinfEvtRetPFIdeEvento ideEvento { get; set; }
        public ReinfEvtRetPFIdeContri ideContri { get; set; }
        public ReinfEvtRetPFIdeEstab ideEstab { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02")]
    public partial class ReinfEvtRetPFIdeContri
    {
        /// <summary>
        /// Within ideContri, nrInsc is written before tpInsc because of the declaration order.
        /// </summary>
        public string nrInsc { get; set; }
        public byte tpInsc { get; set; }
        public string infoComplContri { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02")]
    public partial class ReinfEvtRetPFIdeContriInfoComplContri
    {
        public string natJur { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02")]
    public partial class ReinfEvtRetPFIdeEstab
    {
        /// <summary>
        /// tpInscEstab is always written as a byte. nrInscEstab and ideBenef are omitted when null.
        /// </summary>
        public byte tpInscEstab { get; set; }
        public string nrInscEstab { get; set; }
        /// <summary>
        /// A single beneficiary block per establishment in this mapping.
        /// </summary>
        public ReinfEvtRetPFIdeEstabIdeBenef ideBenef { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02")]
    public partial class ReinfEvtRetPFIdeEstabIdeBenef
    {
        /// <summary>
        /// The beneficiary identifiers are strings written verbatim, and a null one is left out.
        /// </summary>
        public string cpfBenef { get; set; }
        public string nmBenef { get; set; }
        /// <summary>
        /// Repeated idePgto elements sit directly under ideBenef. A null or empty array writes
        /// none.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("idePgto")]
        public ReinfEvtRetPFIdeEstabIdeBenefIdePgto[] idePgto { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02")]
    public partial class ReinfEvtRetPFIdeEstabIdeBenefIdePgto
    {
        /// <summary>
        /// natRend and observ are optional strings. Any left null are not written.
        /// </summary>
        public string natRend { get; set; }
        public string observ { get; set; }
        /// <summary>
        /// Each idePgto carries its own list of infoPgto elements. For example, two idePgto entries
        /// holding three and one infoPgto produce four infoPgto elements in total, split across the
        /// two parents.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("infoPgto")]
        public ReinfEvtRetPFIdeEstabIdeBenefIdePgtoInfoPgto[] infoPgto { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02")]
    public partial class ReinfEvtRetPFIdeEstabIdeBenefIdePgtoInfoPgto
    {
        /// <summary>
        /// With no DataType setting, dtFG is written as a full xsd:dateTime that includes the time
        /// of day. If its Kind is Unspecified, no offset is added.
        /// </summary>
        public System.DateTime dtFG { get; set; }
        /// <summary>
        /// Amounts are strings copied into the XML as given. A null amount omits that element.
        /// </summary>
        public string vlrRendBruto { get; set; }
        public string vlrRendTrib { get; set; }
        public string vlrIR { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool indFciScpSpecified { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02")]
    public partial class ReinfEvtRetPFIdeEstabIdeBenefIdePgtoInfoPgtoRendIsento
    {
        public byte tpIsencao { get; set; }
        public string vlrIsento { get; set; }
        public string descRendimento { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPF4010/v2_01_02")]
    public partial class ReinfEvtRetPFIdeEvento
    {
        /// <summary>
        /// Here tpAmb is a byte, so incoming values above 255 fail to read. indRetif, tpAmb and
        /// procEmi are always written.
        /// </summary>
        public byte indRetif { get; set; }
        public string nrRecibo { get; set; }
        public string perApur { get; set; }
        public byte tpAmb { get; set; }
        public byte procEmi { get; set; }
        public string verProc { get; set; }
    }
}
