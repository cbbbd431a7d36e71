// Layout classes of the official CT-e 4.00 cancellation event schemas, with only the members the code uses.
namespace Jalritor.CT_e.Schemas.CTe_4_00.evCancCTe_v4_00
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    [System.Xml.Serialization.XmlRootAttribute("evCancCTe", Namespace="http://www.portalfiscal.inf.br/cte", IsNullable=false)]
    public partial class evCancCTe
    {
        public evCancCTeDescEvento descEvento { get; set; }
        public string nProt { get; set; }
        public string xJust { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum evCancCTeDescEvento
    {
        Cancelamento,
    }
}
