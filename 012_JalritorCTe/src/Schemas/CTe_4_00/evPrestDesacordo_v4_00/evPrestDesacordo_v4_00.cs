// Layout classes of the official CT-e 4.00 service-in-disagreement event schemas, with only the members the code uses.
namespace Jalritor.CT_e.Schemas.CTe_4_00.evPrestDesacordo_v4_00
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    [System.Xml.Serialization.XmlRootAttribute("evPrestDesacordo", Namespace="http://www.portalfiscal.inf.br/cte", IsNullable=false)]
    public partial class evPrestDesacordo
    {
        /// <summary>
        /// Left null, xObs writes no element at all, since the serializer omits null strings.
        /// </summary>
        public evPrestDesacordoDescEvento descEvento { get; set; }
        /// <summary>
        /// The only member, Item1, is also the enum default, so this element always goes out as the
        /// text "1".
        /// </summary>
        public evPrestDesacordoIndDesacordoOper indDesacordoOper { get; set; }
        public string xObs { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum evPrestDesacordoDescEvento
    {
        /// <summary>
        /// The serializer writes exactly this accented phrase for the member, so the output
        /// encoding must keep the accented characters intact.
        /// </summary>
        [System.Xml.Serialization.XmlEnumAttribute("Prestação do Serviço em Desacordo")]
        PrestacaodoServicoemDesacordo,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum evPrestDesacordoIndDesacordoOper
    {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
    }
}
