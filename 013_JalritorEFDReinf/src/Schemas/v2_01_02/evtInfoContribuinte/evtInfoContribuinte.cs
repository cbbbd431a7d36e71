// Layout classes of the official EFD-Reinf evtInfoContribuinte schema (v2_01_02), with only the members the code uses.
namespace Jalritor.EFDReinf.Schemas.v2_01_02.evtInfoContribuinte
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02")]
    [System.Xml.Serialization.XmlRootAttribute("Reinf", Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02", IsNullable=false)]
    public partial class Reinf
    {
        /// <summary>
        /// Sole child of the Reinf root. All the types below share the same namespace, so nested
        /// elements are qualified the same way as the root.
        /// </summary>
        public ReinfEvtInfoContri evtInfoContri { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02")]
    public partial class ReinfEvtInfoContri
    {
        /// <summary>
        /// Mapped to an attribute of evtInfoContri. A null id omits the attribute.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string id { get; set; }
        /// <summary>
        /// Written in this order: ideContri, then ideEvento, then infoContri. Reordering these
        /// properties reorders the output.
        /// </summary>
        public ReinfEvtInfoContriIdeContri ideContri { get; set; }
        public ReinfEvtInfoContriIdeEvento ideEvento { get; set; }
        public ReinfEvtInfoContriInfoContri infoContri { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02")]
    public partial class ReinfEvtInfoContriIdeContri
    {
        /// <summary>
        /// tpInsc is a value type and is always written, appearing as 0 when unset.
        /// </summary>
        public byte tpInsc { get; set; }
        public string nrInsc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02")]
    public partial class ReinfEvtInfoContriIdeEvento
    {
        /// <summary>
        /// Declared as byte here, so incoming tpAmb text above 255 fails to deserialize. Like
        /// procEmi, it is always written.
        /// </summary>
        public byte tpAmb { get; set; }
        public byte procEmi { get; set; }
        public string verProc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02")]
    public partial class ReinfEvtInfoContriInfoContri
    {
        /// <summary>
        /// This is a choice between two elements. When writing, the runtime type of Item picks the
        /// element name: an Alteracao instance becomes alteracao and an Inclusao instance becomes
        /// inclusao. When reading, the element name decides which type is created. Assigning any
        /// other type makes serialization throw InvalidOperationException, and a null Item writes
        /// neither element.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("alteracao", typeof(ReinfEvtInfoContriInfoContriAlteracao))]
        [System.Xml.Serialization.XmlElementAttribute("inclusao", typeof(ReinfEvtInfoContriInfoContriInclusao))]
        public object Item { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02")]
    public partial class ReinfEvtInfoContriInfoContriAlteracao
    {
        /// <summary>
        /// Its shape matches the inclusao branch, but every level uses a separate class. Data
        /// moving between the two branches must therefore be copied field by field, not assigned
        /// object to object.
        /// </summary>
        public ReinfEvtInfoContriInfoContriAlteracaoIdePeriodo idePeriodo { get; set; }
        public ReinfEvtInfoContriInfoContriAlteracaoInfoCadastro infoCadastro { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02")]
    public partial class ReinfEvtInfoContriInfoContriAlteracaoIdePeriodo
    {
        /// <summary>
        /// Both bounds are strings written verbatim. A null fimValid leaves that element out.
        /// </summary>
        public string iniValid { get; set; }
        public string fimValid { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02")]
    public partial class ReinfEvtInfoContriInfoContriAlteracaoInfoCadastro
    {
        /// <summary>
        /// classTrib is a string and is omitted when null. The three indicators that follow are
        /// bytes and are always written, as 0 when unset.
        /// </summary>
        public string classTrib { get; set; }
        public byte indEscrituracao { get; set; }
        public byte indDesoneracao { get; set; }
        public byte indAcordoIsenMulta { get; set; }
        /// <summary>
        /// XmlSerializer links this flag to indSitPJ by its name. When the flag is false, indSitPJ
        /// is not written even if it holds a value. When reading, the flag becomes true only if an
        /// indSitPJ element was present. XmlIgnore keeps the flag itself out of the XML. For
        /// example, setting indSitPJ to 1 while leaving the flag false produces no indSitPJ
        /// element.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool indSitPJSpecified { get; set; }
        public byte indSitPJ { get; set; }
        /// <summary>
        /// A single optional contato block. If it is null, no contato element is written.
        /// </summary>
        public ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroContato contato { get; set; }
        /// <summary>
        /// Each array entry becomes its own softHouse element directly under infoCadastro, with no
        /// wrapper element. Two entries give two consecutive softHouse elements, and a null or
        /// empty array writes none.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("softHouse")]
        public ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroSoftHouse[] softHouse { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02")]
    public partial class ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroContato
    {
        /// <summary>
        /// Contact fields are strings copied as is. Any left null are not written.
        /// </summary>
        public string nmCtt { get; set; }
        public string cpfCtt { get; set; }
        public string foneFixo { get; set; }
        public string foneCel { get; set; }
        public string email { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02")]
    public partial class ReinfEvtInfoContriInfoContriAlteracaoInfoCadastroSoftHouse
    {
        /// <summary>
        /// Each softHouse entry carries only strings, and a null one is skipped from the XML.
        /// </summary>
        public string cnpjSoftHouse { get; set; }
        public string nmRazao { get; set; }
        public string nmCont { get; set; }
        public string telefone { get; set; }
        public string email { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02")]
    public partial class ReinfEvtInfoContriInfoContriInclusao
    {
        /// <summary>
        /// The inclusao branch of the choice above, with its own period and registration types.
        /// </summary>
        public ReinfEvtInfoContriInfoContriInclusaoIdePeriodo idePeriodo { get; set; }
        public ReinfEvtInfoContriInfoContriInclusaoInfoCadastro infoCadastro { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02")]
    public partial class ReinfEvtInfoContriInfoContriInclusaoIdePeriodo
    {
        /// <summary>
        /// Same rules as the alteracao period: both bounds are strings, and a null bound is not
        /// written.
        /// </summary>
        public string iniValid { get; set; }
        public string fimValid { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02")]
    public partial class ReinfEvtInfoContriInfoContriInclusaoInfoCadastro
    {
        /// <summary>
        /// Matches the alteracao infoCadastro field for field. classTrib is omitted when null, and
        /// the byte indicators are always written.
        /// </summary>
        public string classTrib { get; set; }
        public byte indEscrituracao { get; set; }
        public byte indDesoneracao { get; set; }
        public byte indAcordoIsenMulta { get; set; }
        /// <summary>
        /// Controls whether indSitPJ is written, in the same way as the paired flag in the
        /// alteracao branch. It is set to true on read only when indSitPJ is present.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool indSitPJSpecified { get; set; }
        public byte indSitPJ { get; set; }
        public ReinfEvtInfoContriInfoContriInclusaoInfoCadastroContato contato { get; set; }
        /// <summary>
        /// Written as repeated softHouse elements with no wrapper. A null or empty array writes
        /// none.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("softHouse")]
        public ReinfEvtInfoContriInfoContriInclusaoInfoCadastroSoftHouse[] softHouse { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02")]
    public partial class ReinfEvtInfoContriInfoContriInclusaoInfoCadastroContato
    {
        /// <summary>
        /// Optional contact strings. Null values are left out of the contato element.
        /// </summary>
        public string nmCtt { get; set; }
        public string cpfCtt { get; set; }
        public string foneFixo { get; set; }
        public string foneCel { get; set; }
        public string email { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true, Namespace="http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02")]
    public partial class ReinfEvtInfoContriInfoContriInclusaoInfoCadastroSoftHouse
    {
        /// <summary>
        /// Each entry's strings are written as given, and null ones are omitted.
        /// </summary>
        public string cnpjSoftHouse { get; set; }
        public string nmRazao { get; set; }
        public string nmCont { get; set; }
        public string telefone { get; set; }
        public string email { get; set; }
    }
}
