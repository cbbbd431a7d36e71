// Layout classes of the registration query schema (consCad v2.00), with only the members the code uses.
namespace Evvavex.ClienteInfo.ConsultaCadastro.Sefaz.Schemas.leiauteConsultaCadastro_v2_00
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.portalfiscal.inf.br/nfe")]
    [System.Xml.Serialization.XmlRootAttribute("ConsCad", Namespace = "http://www.portalfiscal.inf.br/nfe", IsNullable = false)]
    public partial class TConsCad
    {
        /// <summary>
        /// versao is written as an attribute of ConsCad, not as a child element.
        /// </summary>
        public TConsCadInfCons infCons { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versao { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.portalfiscal.inf.br/nfe")]
    public partial class TConsCadInfCons
    {
        public string xServ { get; set; }
        /// <summary>
        /// XmlSerializer writes an enum by member name, so UF appears in the XML as the two-letter
        /// abbreviation.
        /// </summary>
        public TUfCons UF { get; set; }
        /// <summary>
        /// Item holds the single key value, and XmlSerializer takes its element name from
        /// ItemElementName. With ItemElementName left at its default, CNPJ (the first member), Item
        /// is written as a CNPJ element; a CPF or IE value needs ItemElementName set to match
        /// first.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("IE", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// XmlIgnore keeps the choice field out of the XML; it only steers which of the three
        /// element names Item gets.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType ItemElementName { get; set; }
    }

    /// <summary>
    /// The member names must match the three XmlElement names on Item for the choice to resolve.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.portalfiscal.inf.br/nfe", IncludeInSchema = false)]
    public enum ItemChoiceType
    {
        CNPJ,
        CPF,
        IE,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.portalfiscal.inf.br/nfe")]
    public enum TUfCons
    {
        /// <summary>
        /// The members before SU are the 26 states and the Federal District by abbreviation. The
        /// XML uses the names, but reordering members changes their numeric values.
        /// </summary>
        AC, AL, AM, AP, BA, CE, DF, ES, GO, MA, MG, MS, MT, PA, PB, PE, PI, PR, RJ, RN, RO, RR, RS, SC, SE, SP, TO, SU
    }
}
