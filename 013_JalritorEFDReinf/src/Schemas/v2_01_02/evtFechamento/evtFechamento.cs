// Layout classes of the official EFD-Reinf evtFechamento schema (v2_01_02), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v2_01_02.evtFechamento
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v2_01_02")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v2_01_02", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// Sole child of the root. A null evtFechaEvPer writes an empty Reinf element.
        /// </summary>
        public ReinfEvtFechaEvPer evtFechaEvPer { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v2_01_02")]
    public partial class ReinfEvtFechaEvPer
    {
        /// <summary>
        /// Child elements are written in declaration order: ideEvento, ideContri, ideRespInf,
        /// infoFech. Moving a property changes the order of elements in the generated XML.
        /// </summary>
        public ReinfEvtFechaEvPerIdeEvento ideEvento { get; set; }
        public ReinfEvtFechaEvPerIdeContri ideContri { get; set; }
        public ReinfEvtFechaEvPerIdeRespInf ideRespInf { get; set; }
        public ReinfEvtFechaEvPerInfoFech infoFech { get; set; }
        /// <summary>
        /// Because id is an attribute, its position after the element properties does not affect
        /// the order of the children.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string id { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v2_01_02")]
    public partial class ReinfEvtFechaEvPerIdeContri
    {
        /// <summary>
        /// tpInsc is a byte and is always written, as 0 when unset. nrInsc is left out when null.
        /// </summary>
        public byte tpInsc { get; set; }
        public string nrInsc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v2_01_02")]
    public partial class ReinfEvtFechaEvPerIdeEvento
    {
        /// <summary>
        /// In this event perApur comes first in ideEvento, and tpAmb and procEmi are bytes that are
        /// always written.
        /// </summary>
        public string perApur { get; set; }
        public byte tpAmb { get; set; }
        public byte procEmi { get; set; }
        public string verProc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v2_01_02")]
    public partial class ReinfEvtFechaEvPerIdeRespInf
    {
        /// <summary>
        /// Four optional strings. Any left null are not written, and a null ideRespInf drops the
        /// whole block.
        /// </summary>
        public string nmResp { get; set; }
        public string cpfResp { get; set; }
        public string telefone { get; set; }
        public string email { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtFechamento/v2_01_02")]
    public partial class ReinfEvtFechaEvPerInfoFech
    {
        /// <summary>
        /// Every entry is a string copied as is into its own element, so a caller can send only the
        /// entries it sets. Entries left null produce no element, and no value is checked or
        /// normalized.
        /// </summary>
        public string evtServTm { get; set; }
        public string evtServPr { get; set; }
        public string evtAssDespRec { get; set; }
        public string evtAssDespRep { get; set; }
        public string evtComProd { get; set; }
        public string evtCPRB { get; set; }
        public string evtAquis { get; set; }
    }
}
