// Layout classes of the official EFD-Reinf evtPrestadorServicos schema (v1_05_01), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v1_05_01.evtPrestadorServicos
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPrestadorServicos/v1_05_01")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtPrestadorServicos/v1_05_01", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// The only root child, in the evtPrestadorServicos namespace; a null value leaves
        /// &lt;Reinf&gt; empty.
        /// </summary>
        public ReinfEvtServPrest evtServPrest { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPrestadorServicos/v1_05_01")]
    public partial class ReinfEvtServPrest
    {
        /// <summary>
        /// id is an attribute of &lt;evtServPrest&gt;, not a child element.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string id { get; set; }
        /// <summary>
        /// Declaration order sets the output order: ideEvento, ideContri, infoServPrest.
        /// </summary>
        public ReinfEvtServPrestIdeEvento ideEvento { get; set; }
        public ReinfEvtServPrestIdeContri ideContri { get; set; }
        public ReinfEvtServPrestInfoServPrest infoServPrest { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPrestadorServicos/v1_05_01")]
    public partial class ReinfEvtServPrestIdeContri
    {
        /// <summary>
        /// tpInsc is always written, as 0 when unset; nrInsc is omitted when null.
        /// </summary>
        public byte tpInsc { get; set; }
        public string nrInsc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPrestadorServicos/v1_05_01")]
    public partial class ReinfEvtServPrestIdeEvento
    {
        /// <summary>
        /// Value-typed fields are always emitted, so an unset indRetif appears as 0. nrRecibo and
        /// the other strings are omitted when null.
        /// </summary>
        public byte indRetif { get; set; }
        public string nrRecibo { get; set; }
        public string perApur { get; set; }
        public uint tpAmb { get; set; }
        public byte procEmi { get; set; }
        public string verProc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPrestadorServicos/v1_05_01")]
    public partial class ReinfEvtServPrestInfoServPrest
    {
        public ReinfEvtServPrestInfoServPrestIdeEstabPrest ideEstabPrest { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPrestadorServicos/v1_05_01")]
    public partial class ReinfEvtServPrestInfoServPrestIdeEstabPrest
    {
        /// <summary>
        /// tpInscEstabPrest is a byte and is always emitted; the nested ideTomador is omitted when
        /// null.
        /// </summary>
        public byte tpInscEstabPrest { get; set; }
        public string nrInscEstabPrest { get; set; }
        public ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador ideTomador { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPrestadorServicos/v1_05_01")]
    public partial class ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomador
    {
        public byte tpInscTomador { get; set; }
        public string nrInscTomador { get; set; }
        /// <summary>
        /// The totals are strings, written exactly as given with no numeric formatting or range
        /// check; a null total is left out rather than written as zero.
        /// </summary>
        public string vlrTotalBruto { get; set; }
        public string vlrTotalBaseRet { get; set; }
        public string vlrTotalRetPrinc { get; set; }
        public string vlrTotalRetAdic { get; set; }
        public string vlrTotalNRetPrinc { get; set; }
        public string vlrTotalNRetAdic { get; set; }
        /// <summary>
        /// Each note becomes a sibling &lt;nfs&gt; element after the totals; a null or empty array
        /// writes none.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("nfs")]
        public ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs[] nfs { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPrestadorServicos/v1_05_01")]
    public partial class ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfs
    {
        public string serie { get; set; }
        public string numDocto { get; set; }
        /// <summary>
        /// DataType "date" makes the serializer write only the date part, in yyyy-MM-dd form, and
        /// drop the time, so a value carrying a time of 14:30 loses it. The property is a value
        /// type and is always written; when unset, it yields the date of DateTime.MinValue.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute(DataType="date")]
        public System.DateTime dtEmissaoNF { get; set; }
        public string vlrBruto { get; set; }
        /// <summary>
        /// obs is a string and is omitted when null.
        /// </summary>
        public string obs { get; set; }
        /// <summary>
        /// Each service type becomes a sibling &lt;infoTpServ&gt; element inside its own
        /// &lt;nfs&gt;, after obs.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("infoTpServ")]
        public ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ[] infoTpServ { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPrestadorServicos/v1_05_01")]
    public partial class ReinfEvtServPrestInfoServPrestIdeEstabPrestIdeTomadorNfsInfoTpServ
    {
        /// <summary>
        /// All amounts are strings, written as given. A null amount is omitted rather than written
        /// as zero, and nothing checks that the per-type values match the totals above.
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
