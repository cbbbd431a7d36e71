// Layout classes of the official CT-e DistDFe 1.01 answer schemas, with only the members the code uses.
namespace Jalritor.CT_e.Schemas.leiauteretDistDFe_1_01
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    [System.Xml.Serialization.XmlRootAttribute("retDistDFeInt", Namespace="http://www.portalfiscal.inf.br/cte", IsNullable=false)]
    public partial class retDistDFeInt
    {
        /// <summary>
        /// cStat and xMotivo stay as the returned text, so cStat is a string and any check against
        /// a status code compares strings.
        /// </summary>
        public string cStat { get; set; }
        public string xMotivo { get; set; }
        /// <summary>
        /// ultNSU and maxNSU keep the service's text unchanged, leading zeros included.
        /// </summary>
        public string ultNSU { get; set; }
        public string maxNSU { get; set; }
        /// <summary>
        /// Null when the answer carries no lot.
        /// </summary>
        public retDistDFeIntLoteDistDFeInt loteDistDFeInt { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class retDistDFeIntLoteDistDFeInt
    {
        /// <summary>
        /// Each docZip element becomes one array item, with no wrapper; when none are present the
        /// array stays null.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("docZip")]
        public retDistDFeIntLoteDistDFeIntDocZip[] docZip { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class retDistDFeIntLoteDistDFeIntDocZip
    {
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string NSU { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string schema { get; set; }
        /// <summary>
        /// The serializer decodes the element's base64 text into these bytes and does nothing more
        /// with them; the schema attribute names the layout they hold.
        /// </summary>
        [System.Xml.Serialization.XmlTextAttribute(DataType="base64Binary")]
        public byte[] Value { get; set; }
    }
}
