// Layout classes of the official EFD-Reinf evtAquisicaoProdRural schema (v2_01_02), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v2_01_02.evtAquisicaoProdRural
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtAquisicaoProdRural/v2_01_02")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtAquisicaoProdRural/v2_01_02", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// Null omits the event element on output, and reading a document without it leaves the
        /// property null.
        /// </summary>
        public ReinfEvtAqProd evtAqProd { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtAquisicaoProdRural/v2_01_02")]
    public partial class ReinfEvtAqProd
    {
        /// <summary>
        /// Written as an attribute on the evtAqProd start tag. The child sections follow in the
        /// order ideEvento, ideContri, infoAquisProd.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string id { get; set; }
        public ReinfEvtAqProdIdeEvento ideEvento { get; set; }
        public ReinfEvtAqProdIdeContri ideContri { get; set; }
        public ReinfEvtAqProdInfoAquisProd infoAquisProd { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtAquisicaoProdRural/v2_01_02")]
    public partial class ReinfEvtAqProdIdeContri
    {
        public byte tpInsc { get; set; }
        public string nrInsc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtAquisicaoProdRural/v2_01_02")]
    public partial class ReinfEvtAqProdIdeEvento
    {
        /// <summary>
        /// indRetif, tpAmb and procEmi are value types and are always written, 0 when unset. The
        /// string fields, including nrRecibo and retifS1250, are dropped when null.
        /// </summary>
        public byte indRetif { get; set; }
        public string nrRecibo { get; set; }
        public string perApur { get; set; }
        public uint tpAmb { get; set; }
        public byte procEmi { get; set; }
        public string verProc { get; set; }
        /// <summary>
        /// retifS1250 is a string, so it is written after verProc only when set.
        /// </summary>
        public string retifS1250 { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtAquisicaoProdRural/v2_01_02")]
    public partial class ReinfEvtAqProdInfoAquisProd
    {
        /// <summary>
        /// Holds a single ideEstabAdquir, since the property is not an array.
        /// </summary>
        public ReinfEvtAqProdInfoAquisProdIdeEstabAdquir ideEstabAdquir { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtAquisicaoProdRural/v2_01_02")]
    public partial class ReinfEvtAqProdInfoAquisProdIdeEstabAdquir
    {
        /// <summary>
        /// tpInscAdq is a byte and is written as 0 when unset. Incoming text outside 0 to 255 fails
        /// deserialization.
        /// </summary>
        public byte tpInscAdq { get; set; }
        public string nrInscAdq { get; set; }
        /// <summary>
        /// One ideProdutor per establishment, because the property is not an array.
        /// </summary>
        public ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor ideProdutor { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtAquisicaoProdRural/v2_01_02")]
    public partial class ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutor
    {
        /// <summary>
        /// tpInscProd is always written. indOpcCP is a string and is omitted when null.
        /// </summary>
        public byte tpInscProd { get; set; }
        public string nrInscProd { get; set; }
        public string indOpcCP { get; set; }
        /// <summary>
        /// Each array entry becomes its own detAquis element directly under ideProdutor. A null or
        /// empty array writes no detAquis elements.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("detAquis")]
        public ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis[] detAquis { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtAquisicaoProdRural/v2_01_02")]
    public partial class ReinfEvtAqProdInfoAquisProdIdeEstabAdquirIdeProdutorDetAquis
    {
        /// <summary>
        /// indAquis is a byte, written as 0 when unset and range-checked on read.
        /// </summary>
        public byte indAquis { get; set; }
        /// <summary>
        /// The amounts are strings written verbatim, so their decimal format is set by whoever
        /// fills them, and a null amount is left out.
        /// </summary>
        public string vlrBruto { get; set; }
        public string vlrCPDescPR { get; set; }
        public string vlrRatDescPR { get; set; }
        public string vlrSenarDesc { get; set; }
    }
}
