// Layout classes of the official EFD-Reinf evtTomadorServicos schema (v1_05_01), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v1_05_01.evtTomadorServicos
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTomadorServicos/v1_05_01")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtTomadorServicos/v1_05_01", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// Null omits the event element on output. Reading a document without it leaves this
        /// property null.
        /// </summary>
        public ReinfEvtServTom evtServTom { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTomadorServicos/v1_05_01")]
    public partial class ReinfEvtServTom
    {
        /// <summary>
        /// The attribute sits on the start tag, so its place in the class does not matter. The
        /// child elements follow in the order ideEvento, ideContri, infoServTom.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string id { get; set; }
        public ReinfEvtServTomIdeEvento ideEvento { get; set; }
        public ReinfEvtServTomIdeContri ideContri { get; set; }
        public ReinfEvtServTomInfoServTom infoServTom { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTomadorServicos/v1_05_01")]
    public partial class ReinfEvtServTomIdeContri
    {
        public byte tpInsc { get; set; }
        public string nrInsc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTomadorServicos/v1_05_01")]
    public partial class ReinfEvtServTomIdeEvento
    {
        /// <summary>
        /// indRetif, tpAmb and procEmi are value types, so each is always written, as 0 when unset.
        /// nrRecibo is a string and is dropped from the output when null.
        /// </summary>
        public byte indRetif { get; set; }
        public string nrRecibo { get; set; }
        public string perApur { get; set; }
        public uint tpAmb { get; set; }
        public byte procEmi { get; set; }
        public string verProc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTomadorServicos/v1_05_01")]
    public partial class ReinfEvtServTomInfoServTom
    {
        /// <summary>
        /// Not an array, so the class can hold only one ideEstabObra per event.
        /// </summary>
        public ReinfEvtServTomInfoServTomIdeEstabObra ideEstabObra { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTomadorServicos/v1_05_01")]
    public partial class ReinfEvtServTomInfoServTomIdeEstabObra
    {
        /// <summary>
        /// tpInscEstab and indObra are bytes and are written as 0 when unset. Incoming text outside
        /// 0 to 255, or not numeric, fails deserialization.
        /// </summary>
        public byte tpInscEstab { get; set; }
        public string nrInscEstab { get; set; }
        public byte indObra { get; set; }
        public ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServ idePrestServ { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTomadorServicos/v1_05_01")]
    public partial class ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServ
    {
        /// <summary>
        /// The totals are strings and are written verbatim. The serializer does no number
        /// formatting, so the decimal separator and precision are whatever the caller put in.
        /// </summary>
        public string cnpjPrestador { get; set; }
        public string vlrTotalBruto { get; set; }
        public string vlrTotalBaseRet { get; set; }
        public string vlrTotalRetPrinc { get; set; }
        public string vlrTotalRetAdic { get; set; }
        public string vlrTotalNRetPrinc { get; set; }
        public string vlrTotalNRetAdic { get; set; }
        public byte indCPRB { get; set; }
        /// <summary>
        /// Each array entry becomes its own nfs element directly under idePrestServ, with no
        /// wrapper element. A null or empty array writes no nfs elements, and reading gathers every
        /// nfs element into the array.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("nfs")]
        public ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs[] nfs { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTomadorServicos/v1_05_01")]
    public partial class ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfs
    {
        public string serie { get; set; }
        public string numDocto { get; set; }
        /// <summary>
        /// DataType date makes the serializer write only the date part, in yyyy-MM-dd form, and
        /// drop any time of day. Reading expects the same date-only text.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(DataType="date")]
        public System.DateTime dtEmissaoNF { get; set; }
        public string vlrBruto { get; set; }
        public string obs { get; set; }
        /// <summary>
        /// Repeats inline like nfs: one infoTpServ element per entry, and none for a null or empty
        /// array.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("infoTpServ")]
        public ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ[] infoTpServ { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtTomadorServicos/v1_05_01")]
    public partial class ReinfEvtServTomInfoServTomIdeEstabObraIdePrestServNfsInfoTpServ
    {
        /// <summary>
        /// These amounts are strings too, so the same caller-side formatting applies. A null amount
        /// is left out of the output.
        /// </summary>
        public string tpServico { get; set; }
        public string vlrBaseRet { get; set; }
        public string vlrRetencao { get; set; }
        public string vlrRetSub { get; set; }
        public string vlrNRetPrinc { get; set; }
        public string vlrServicos15 { get; set; }
        public string vlrServicos20 { get; set; }
        public string vlrServicos25 { get; set; }
        public string vlrAdicional { get; set; }
        public string vlrNRetAdic { get; set; }
    }
}
