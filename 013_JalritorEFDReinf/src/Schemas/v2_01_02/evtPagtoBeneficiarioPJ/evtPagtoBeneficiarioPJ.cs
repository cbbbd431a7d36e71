// Layout classes of the official EFD-Reinf evtPagtoBeneficiarioPJ schema (v2_01_02), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v2_01_02.evtPagtoBeneficiarioPJ
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPJ/v2_01_02")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPJ/v2_01_02", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// Sole child of the root for this schema's namespace.
        /// </summary>
        public ReinfEvtRetPJ evtRetPJ { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPJ/v2_01_02")]
    public partial class ReinfEvtRetPJ
    {
        /// <summary>
        /// Written as an attribute on evtRetPJ, and omitted when null.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string id { get; set; }
        /// <summary>
        /// Children are written in this order: ideEvento, ideContri, ideEstab.
        /// </summary>
        public ReinfEvtRetPJIdeEvento ideEvento { get; set; }
        public ReinfEvtRetPJIdeContri ideContri { get; set; }
        public ReinfEvtRetPJIdeEstab ideEstab { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPJ/v2_01_02")]
    public partial class ReinfEvtRetPJIdeContri
    {
        /// <summary>
        /// nrInsc is written before tpInsc, as declared.
        /// </summary>
        public string nrInsc { get; set; }
        public byte tpInsc { get; set; }
        public string infoComplContri { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPJ/v2_01_02")]
    public partial class ReinfEvtRetPJIdeContriInfoComplContri
    {
        public string natJur { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPJ/v2_01_02")]
    public partial class ReinfEvtRetPJIdeEstab
    {
        /// <summary>
        /// The byte tpInscEstab is always written. A null nrInscEstab or ideBenef is skipped.
        /// </summary>
        public byte tpInscEstab { get; set; }
        public string nrInscEstab { get; set; }
        public ReinfEvtRetPJIdeEstabIdeBenef ideBenef { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPJ/v2_01_02")]
    public partial class ReinfEvtRetPJIdeEstabIdeBenef
    {
        /// <summary>
        /// The beneficiary strings are copied verbatim and omitted when null.
        /// </summary>
        public string cnpjBenef { get; set; }
        public string nmBenef { get; set; }
        /// <summary>
        /// isenImun is a byte with no Specified flag, so it is always written, as 0 when unset.
        /// </summary>
        public byte isenImun { get; set; }
        /// <summary>
        /// Repeated idePgto elements under ideBenef, with no wrapper. A null or empty array writes
        /// none.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("idePgto")]
        public ReinfEvtRetPJIdeEstabIdeBenefIdePgto[] idePgto { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPJ/v2_01_02")]
    public partial class ReinfEvtRetPJIdeEstabIdeBenefIdePgto
    {
        /// <summary>
        /// natRend and observ are omitted when null.
        /// </summary>
        public string natRend { get; set; }
        public string observ { get; set; }
        /// <summary>
        /// Each idePgto owns its own repeated infoPgto elements.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("infoPgto")]
        public ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgto[] infoPgto { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPJ/v2_01_02")]
    public partial class ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgto
    {
        /// <summary>
        /// Serialized as xsd:dateTime with the time of day included, because no date-only DataType
        /// is set.
        /// </summary>
        public System.DateTime dtFG { get; set; }
        /// <summary>
        /// vlrBruto is a string written as given.
        /// </summary>
        public string vlrBruto { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool indFciScpSpecified { get; set; }
        /// <summary>
        /// paisResidExt is omitted when null, and so is retencoes below it, which drops the whole
        /// retencoes block.
        /// </summary>
        public string paisResidExt { get; set; }
        public ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgtoRetencoes retencoes { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPJ/v2_01_02")]
    public partial class ReinfEvtRetPJIdeEstabIdeBenefIdePgtoInfoPgtoRetencoes
    {
        /// <summary>
        /// Each tribute has a base value followed by its amount, all strings copied verbatim.
        /// Setting only some of them writes only those elements inside retencoes.
        /// </summary>
        public string vlrBaseIR { get; set; }
        public string vlrIR { get; set; }
        public string vlrBaseAgreg { get; set; }
        public string vlrAgreg { get; set; }
        public string vlrBaseCSLL { get; set; }
        public string vlrCSLL { get; set; }
        public string vlrBaseCofins { get; set; }
        public string vlrCofins { get; set; }
        public string vlrBasePP { get; set; }
        public string vlrPP { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtPagtoBeneficiarioPJ/v2_01_02")]
    public partial class ReinfEvtRetPJIdeEvento
    {
        /// <summary>
        /// indRetif, tpAmb and procEmi are bytes that are always written. nrRecibo, perApur and
        /// verProc are strings omitted when null.
        /// </summary>
        public byte indRetif { get; set; }
        public string nrRecibo { get; set; }
        public string perApur { get; set; }
        public byte tpAmb { get; set; }
        public byte procEmi { get; set; }
        public string verProc { get; set; }
    }
}
