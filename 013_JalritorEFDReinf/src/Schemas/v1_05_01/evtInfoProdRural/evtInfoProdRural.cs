// Layout classes of the official EFD-Reinf evtInfoProdRural schema (v1_05_01), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v1_05_01.evtInfoProdRural
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoProdRural/v1_05_01")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoProdRural/v1_05_01", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// The only root child. The event element is named evtComProd even though the schema
        /// namespace is evtInfoProdRural, because the property name sets the element name.
        /// </summary>
        public ReinfEvtComProd evtComProd { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoProdRural/v1_05_01")]
    public partial class ReinfEvtComProd
    {
        /// <summary>
        /// id is an attribute of &lt;evtComProd&gt;, not a child element.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string id { get; set; }
        /// <summary>
        /// Children are written in declaration order: ideContri, ideEvento, infoComProd.
        /// </summary>
        public ReinfEvtComProdIdeContri ideContri { get; set; }
        public ReinfEvtComProdIdeEvento ideEvento { get; set; }
        public ReinfEvtComProdInfoComProd infoComProd { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoProdRural/v1_05_01")]
    public partial class ReinfEvtComProdIdeContri
    {
        /// <summary>
        /// tpInsc is always written, as 0 when unset; nrInsc is omitted when null.
        /// </summary>
        public byte tpInsc { get; set; }
        public string nrInsc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoProdRural/v1_05_01")]
    public partial class ReinfEvtComProdIdeEvento
    {
        /// <summary>
        /// Byte and uint values are always emitted, so an unset indRetif writes 0. nrRecibo, as a
        /// string, is omitted when null.
        /// </summary>
        public byte indRetif { get; set; }
        public string nrRecibo { get; set; }
        public string perApur { get; set; }
        public uint tpAmb { get; set; }
        public byte procEmi { get; set; }
        public string verProc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoProdRural/v1_05_01")]
    public partial class ReinfEvtComProdInfoComProd
    {
        public ReinfEvtComProdInfoComProdIdeEstab ideEstab { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoProdRural/v1_05_01")]
    public partial class ReinfEvtComProdInfoComProdIdeEstab
    {
        /// <summary>
        /// tpInscEstab is always written; nrInscEstab is omitted when null.
        /// </summary>
        public byte tpInscEstab { get; set; }
        public string nrInscEstab { get; set; }
        /// <summary>
        /// The totals are strings, written verbatim. The serializer neither formats nor validates
        /// them, and a null total is omitted rather than written as zero.
        /// </summary>
        public string vlrRecBrutaTotal { get; set; }
        public string vlrCPApur { get; set; }
        public string vlrRatApur { get; set; }
        public string vlrSenarApur { get; set; }
        public string vlrCPSuspTotal { get; set; }
        public string vlrRatSuspTotal { get; set; }
        public string vlrSenarSuspTotal { get; set; }
        /// <summary>
        /// Flattened array of sibling &lt;tipoCom&gt; elements, written after the totals; a null or
        /// empty array writes none.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("tipoCom")]
        public ReinfEvtComProdInfoComProdIdeEstabTipoCom[] tipoCom { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoProdRural/v1_05_01")]
    public partial class ReinfEvtComProdInfoComProdIdeEstabTipoCom
    {
        /// <summary>
        /// indCom is a byte and is always emitted; vlrRecBruta is a string and is omitted when
        /// null.
        /// </summary>
        public byte indCom { get; set; }
        public string vlrRecBruta { get; set; }
    }
}
