// Layout classes of the official fiscal document schemas, with only the members the code uses.
namespace Jalritor.SAT.Schemas.CFeRecepcao {

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    [System.Xml.Serialization.XmlRootAttribute("CFe", IsNullable=false)]
    public partial class CFe {
        public envCFeInfCFe infCFe { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFe {
        public envCFeInfCFeIde ide { get; set; }
        public envCFeInfCFeEmit emit { get; set; }
        public envCFeInfCFeDest dest { get; set; }
        public envCFeInfCFeEntrega entrega { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("det")]
        public envCFeInfCFeDet[] det { get; set; }
        public envCFeInfCFeTotal total { get; set; }
        public envCFeInfCFePgto pgto { get; set; }
        public envCFeInfCFeInfAdic infAdic { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versaoDadosEnt { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeIde {
        public string nserieSAT { get; set; }
        public string nCFe { get; set; }
        public string CNPJ { get; set; }
        public string signAC { get; set; }
        public string numeroCaixa { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeEmit {
        public string CNPJ { get; set; }
        public string IE { get; set; }
        public string IM { get; set; }
        public string cRegTribISSQN { get; set; }
        public string indRatISSQN { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDest {
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType ItemElementName { get; set; }
        public string xNome { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeEntrega {
        public string xLgr { get; set; }
        public string nro { get; set; }
        public string xCpl { get; set; }
        public string xBairro { get; set; }
        public string xMun { get; set; }
        public string UF { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDet {
        public envCFeInfCFeDetProd prod { get; set; }
        public envCFeInfCFeDetImposto imposto { get; set; }
        public string infAdProd { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string nItem { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetProd {
        public string cProd { get; set; }
        public string cEAN { get; set; }
        public string xProd { get; set; }
        public string NCM { get; set; }
        public string CFOP { get; set; }
        public string uCom { get; set; }
        public string qCom { get; set; }
        public string vUnCom { get; set; }
        public string indRegra { get; set; }
        public string vOutro { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImposto {
        public string vItem12741 { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("ICMS", typeof(envCFeInfCFeDetImpostoICMS))]
        [System.Xml.Serialization.XmlElementAttribute("ISSQN", typeof(envCFeInfCFeDetImpostoISSQN))]
        public object Item { get; set; }
        public envCFeInfCFeDetImpostoPIS PIS { get; set; }
        public envCFeInfCFeDetImpostoPISST PISST { get; set; }
        public envCFeInfCFeDetImpostoCOFINS COFINS { get; set; }
        public envCFeInfCFeDetImpostoCOFINSST COFINSST { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoICMS {
        [System.Xml.Serialization.XmlElementAttribute("ICMS00", typeof(envCFeInfCFeDetImpostoICMSICMS00))]
        [System.Xml.Serialization.XmlElementAttribute("ICMS40", typeof(envCFeInfCFeDetImpostoICMSICMS40))]
        [System.Xml.Serialization.XmlElementAttribute("ICMSSN102", typeof(envCFeInfCFeDetImpostoICMSICMSSN102))]
        [System.Xml.Serialization.XmlElementAttribute("ICMSSN900", typeof(envCFeInfCFeDetImpostoICMSICMSSN900))]
        public object Item { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoICMSICMS00 {
        public string Orig { get; set; }
        public string CST { get; set; }
        public string pICMS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoICMSICMS40 {
        public string Orig { get; set; }
        public string CST { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoICMSICMSSN102 {
        public string Orig { get; set; }
        public string CSOSN { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoICMSICMSSN900 {
        public string Orig { get; set; }
        public string CSOSN { get; set; }
        public string pICMS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoPIS {
        [System.Xml.Serialization.XmlElementAttribute("PISAliq", typeof(envCFeInfCFeDetImpostoPISPISAliq))]
        [System.Xml.Serialization.XmlElementAttribute("PISQtde", typeof(envCFeInfCFeDetImpostoPISPISQtde))]
        [System.Xml.Serialization.XmlElementAttribute("PISNT", typeof(envCFeInfCFeDetImpostoPISPISNT))]
        [System.Xml.Serialization.XmlElementAttribute("PISSN", typeof(envCFeInfCFeDetImpostoPISPISSN))]
        [System.Xml.Serialization.XmlElementAttribute("PISOutr", typeof(envCFeInfCFeDetImpostoPISPISOutr))]
        public object Item { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoPISPISAliq {
        public string CST { get; set; }
        public string vBC { get; set; }
        public string pPIS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoPISPISQtde {
        public string CST { get; set; }
        public string qBCProd { get; set; }
        public string vAliqProd { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoPISPISNT {
        public string CST { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoPISPISSN {
        public string CST { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoPISPISOutr {
        public string CST { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("pPIS", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("qBCProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vAliqProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vBC", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
        public string[] Items { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemsChoiceType[] ItemsElementName { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoPISST {
        [System.Xml.Serialization.XmlElementAttribute("pPIS", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("qBCProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vAliqProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vBC", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
        public string[] Items { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemsChoiceType1[] ItemsElementName { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoCOFINS {
        [System.Xml.Serialization.XmlElementAttribute("COFINSAliq", typeof(envCFeInfCFeDetImpostoCOFINSCOFINSAliq))]
        [System.Xml.Serialization.XmlElementAttribute("COFINSQtde", typeof(envCFeInfCFeDetImpostoCOFINSCOFINSQtde))]
        [System.Xml.Serialization.XmlElementAttribute("COFINSNT", typeof(envCFeInfCFeDetImpostoCOFINSCOFINSNT))]
        [System.Xml.Serialization.XmlElementAttribute("COFINSSN", typeof(envCFeInfCFeDetImpostoCOFINSCOFINSSN))]
        [System.Xml.Serialization.XmlElementAttribute("COFINSOutr", typeof(envCFeInfCFeDetImpostoCOFINSCOFINSOutr))]
        public object Item { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoCOFINSCOFINSAliq {
        public string CST { get; set; }
        public string vBC { get; set; }
        public string pCOFINS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoCOFINSCOFINSQtde {
        public string CST { get; set; }
        public string qBCProd { get; set; }
        public string vAliqProd { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoCOFINSCOFINSNT {
        public string CST { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoCOFINSCOFINSSN {
        public string CST { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoCOFINSCOFINSOutr {
        public string CST { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("pCOFINS", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("qBCProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vAliqProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vBC", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
        public string[] Items { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemsChoiceType2[] ItemsElementName { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoCOFINSST {
        [System.Xml.Serialization.XmlElementAttribute("pCOFINS", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("qBCProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vAliqProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vBC", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
        public string[] Items { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemsChoiceType3[] ItemsElementName { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeDetImpostoISSQN {
        public string vDeducISSQN { get; set; }
        public string vAliq { get; set; }
        public string cMunFG { get; set; }
        public string cListServ { get; set; }
        public string indIncFisc { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeTotal {
        public envCFeInfCFeTotalDescAcrEntr DescAcrEntr { get; set; }
        public string vCFeLei12741 { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeTotalDescAcrEntr {
        [System.Xml.Serialization.XmlElementAttribute("vAcresSubtot", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vDescSubtot", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType1 ItemElementName { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFePgto {
        [System.Xml.Serialization.XmlElementAttribute("MP")]
        public envCFeInfCFePgtoMP[] MP { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFePgtoMP {
        public string cMP { get; set; }
        public string vMP { get; set; }
        public string cAdmC { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute()]
    public partial class envCFeInfCFeInfAdic {
        public string infCpl { get; set; }
    }
}

