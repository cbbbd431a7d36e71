// Layout classes of the official MDF-e 3.00 schemas, with only the members the code uses.
namespace Jalritor.MDF_e.Schemas.leiauteCancMDFe_v3_00
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    [System.Xml.Serialization.XmlRootAttribute("evCancMDFe", Namespace="http://www.portalfiscal.inf.br/mdfe", IsNullable=false)]
    public partial class evCancMDFe
    {
        /// <summary>
        /// Single-member enum without XmlEnum, so the element always reads "Cancelamento", even
        /// when left unset.
        /// </summary>
        public evCancMDFeDescEvento descEvento { get; set; }
        /// <summary>
        /// Authorisation protocol of the manifest being cancelled, as text.
        /// </summary>
        public string nProt { get; set; }
        /// <summary>
        /// Justification text, written as given.
        /// </summary>
        public string xJust { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/mdfe")]
    public enum evCancMDFeDescEvento
    {
        Cancelamento,
    }
}
