// Layout classes of the official CT-e distribution (cteProc) schemas, with only the members the code uses.
namespace Jalritor.CT_e.Schemas.leiauteProcCTe_v3_00
{
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    [System.Xml.Serialization.XmlRootAttribute("cteProc", Namespace="http://www.portalfiscal.inf.br/cte", IsNullable=false)]
    public partial class cteProc
    {
        /// <summary>
        /// Deserializing a cteProc fills this tree; elements with no property are skipped, so
        /// documents with many more elements read fine.
        /// </summary>
        public TCTe CTe { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTe
    {
        public TCTeInfCte infCte { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCte
    {
        /// <summary>
        /// rem, exped, receb and dest may be absent from a document; each absent one stays null, so
        /// a reader has to check every party before use.
        /// </summary>
        public TCTeInfCteIde ide { get; set; }
        public TCTeInfCteEmit emit { get; set; }
        public TCTeInfCteRem rem { get; set; }
        public TCTeInfCteExped exped { get; set; }
        public TCTeInfCteReceb receb { get; set; }
        public TCTeInfCteDest dest { get; set; }
        public TCTeInfCteVPrest vPrest { get; set; }
        /// <summary>
        /// Null when the document has no infCTeNorm, which leaves infDoc and the NF-e keys out of
        /// reach.
        /// </summary>
        public TCTeInfCteInfCTeNorm infCTeNorm { get; set; }
        /// <summary>
        /// The infCte Id as a plain string attribute.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Id { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteIde
    {
        /// <summary>
        /// nCT and dhEmi keep the document's text unparsed.
        /// </summary>
        public string nCT { get; set; }
        public string dhEmi { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteEmit
    {
        /// <summary>
        /// Here the emitter's CNPJ is a plain element, not a CNPJ/CPF choice like the parties
        /// below.
        /// </summary>
        public string CNPJ { get; set; }
        public string xNome { get; set; }
        /// <summary>
        /// Only the emitter's UF is mapped from the address.
        /// </summary>
        public TEndeEmi enderEmit { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TEndeEmi
    {
        /// <summary>
        /// Uses TUF_sem_EX, so a UF of "EX" can't be read and makes deserialization throw.
        /// </summary>
        public TUF_sem_EX UF { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteRem
    {
        /// <summary>
        /// For each party, Item holds the CNPJ or CPF and ItemElementName tells which; the four
        /// parties use ItemChoiceType1 to ItemChoiceType4, since each choice field needs its own
        /// identifier type, though all four list CNPJ then CPF.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// Set on reading from the tag found, e.g. a CPF element leaves ItemChoiceType1.CPF here.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType1 ItemElementName { get; set; }
        public string xNome { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteExped
    {
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// Same pairing for the expedidor, with ItemChoiceType2.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType2 ItemElementName { get; set; }
        public string xNome { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteReceb
    {
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// Same pairing for the recebedor, with ItemChoiceType3.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType3 ItemElementName { get; set; }
        public string xNome { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteDest
    {
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        /// <summary>
        /// Same pairing for the destinatário, with ItemChoiceType4.
        /// </summary>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType4 ItemElementName { get; set; }
        public string xNome { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteVPrest
    {
        /// <summary>
        /// The total service value as the raw decimal text of the document, so parsing it is left
        /// to the reader.
        /// </summary>
        public string vTPrest { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteInfCTeNorm
    {
        public TCTeInfCteInfCTeNormInfDoc infDoc { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteInfCTeNormInfDoc
    {
        /// <summary>
        /// The infNFe elements sit directly under infDoc with no wrapper; each becomes one array
        /// item, and with none present the array stays null rather than empty.
        /// </summary>
        [System.Xml.Serialization.XmlElementAttribute("infNFe")]
        public TCTeInfCteInfCTeNormInfDocInfNFe[] infNFe { get; set; }
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public partial class TCTeInfCteInfCTeNormInfDocInfNFe
    {
        /// <summary>
        /// The NF-e access key kept as a string, so its leading zeros survive.
        /// </summary>
        public string chave { get; set; }
    }

    /// <summary>
    /// The 27 codes without EX; each member's name is the text written and read.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte")]
    public enum TUF_sem_EX
    {
        AC,
        AL,
        AM,
        AP,
        BA,
        CE,
        DF,
        ES,
        GO,
        MA,
        MG,
        MS,
        MT,
        PA,
        PB,
        PE,
        PI,
        PR,
        RJ,
        RN,
        RO,
        RR,
        RS,
        SC,
        SE,
        SP,
        TO,
    }

    /// <summary>
    /// ItemChoiceType1 to ItemChoiceType4 serve rem, exped, receb and dest in that order; they are
    /// out of generated schemas.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte", IncludeInSchema = false)]
    public enum ItemChoiceType1
    {
        CNPJ,
        CPF,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte", IncludeInSchema = false)]
    public enum ItemChoiceType2
    {
        CNPJ,
        CPF,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte", IncludeInSchema = false)]
    public enum ItemChoiceType3
    {
        CNPJ,
        CPF,
    }

    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/cte", IncludeInSchema = false)]
    public enum ItemChoiceType4
    {
        CNPJ,
        CPF,
    }
}
