// Layout classes of the official EFD-Reinf receipt query answer (retornoRecibosChaveEvento) schemas, with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v1_05_01.retornoRecibosChaveEvento
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/retornoRecibosChaveEvento/v1_05_01")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/retornoRecibosChaveEvento/v1_05_01", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// Null when the answer has no retornoEventos element.
        /// </summary>
        public ReinfRetornoEventos retornoEventos { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/retornoRecibosChaveEvento/v1_05_01")]
    public partial class ReinfRetornoEventos
    {
        /// <summary>
        /// One array entry for each evento element repeated directly under retornoEventos.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("evento")]
        public ReinfRetornoEventosEvento[] evento { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.reinf.esocial.gov.br/schemas/retornoRecibosChaveEvento/v1_05_01")]
    public partial class ReinfRetornoEventosEvento
    {
        /// <summary>
        /// Every field, including the validity and reception values, is a string. No date parsing
        /// happens during deserialization, so the text comes through exactly as sent.
        /// </summary>
        public string iniValid { get; set; }
        public string fimValid { get; set; }
        public string dtHoraRecebimento { get; set; }
        public string nrRecibo { get; set; }
        public string situacaoEvento { get; set; }
        public string aplicacaoRecepcao { get; set; }
        /// <summary>
        /// Read from the id attribute of each evento element.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string id { get; set; }
    }
}
