// Layout classes of the official fiscal document schemas, with only the members the code uses.
namespace Jalritor.NF_e.Schemas.leiauteNFe_v3_10 {

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    [System.Xml.Serialization.XmlRootAttribute("NFe", Namespace="http://www.portalfiscal.inf.br/nfe", IsNullable=false)]
    public partial class TNFe {
        public TNFeInfNFe infNFe { get; set; }
        public TNFeInfNFeSupl infNFeSupl { get; set; }
        [System.Xml.Serialization.XmlAnyElementAttribute("Signature", Namespace="http://www.w3.org/2000/09/xmldsig#")]
        public System.Xml.XmlElement Signature { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeSupl {
        public string qrCode { get; set; }
        public string urlChave { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    [System.Xml.Serialization.XmlRootAttribute("enviNFe", Namespace="http://www.portalfiscal.inf.br/nfe", IsNullable=false)]
    public partial class TEnviNFe {
        public string idLote { get; set; }
        public TEnviNFeIndSinc indSinc { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("NFe")]
        public TNFe[] NFe { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versao { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TEnviNFeIndSinc {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFe {
        public TNFeInfNFeIde ide { get; set; }
        public TNFeInfNFeEmit emit { get; set; }
        public TNFeInfNFeDest dest { get; set; }
        public TLocal retirada { get; set; }
        public TLocal entrega { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("autXML")]
        public TNFeInfNFeAutXML[] autXML { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("det")]
        public TNFeInfNFeDet[] det { get; set; }
        public TNFeInfNFeTotal total { get; set; }
        public TNFeInfNFeTransp transp { get; set; }
        public TNFeInfNFeCobr cobr { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("pag")]
        public TNFeInfNFePag[] pag { get; set; }
        public TNFeInfNFeInfAdic infAdic { get; set; }
        public TNFeInfNFeExporta exporta { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string versao { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute("Id")]
        public string Id { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeIde {
        public TCodUfIBGE cUF { get; set; }
        public string cNF { get; set; }
        public string natOp { get; set; }
        public TNFeInfNFeIdeIndPag indPag { get; set; }
        public TMod mod { get; set; }
        public string serie { get; set; }
        public string nNF { get; set; }
        public string dhEmi { get; set; }
        public string dhSaiEnt { get; set; }
        public TNFeInfNFeIdeTpNF tpNF { get; set; }
        public TNFeInfNFeIdeIdDest idDest { get; set; }
        public string cMunFG { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("NFref")]
        public TNFeInfNFeIdeNFref[] NFref { get; set; }
        public TNFeInfNFeIdeTpImp tpImp { get; set; }
        public TNFeInfNFeIdeTpEmis tpEmis { get; set; }
        public string cDV { get; set; }
        public TAmb tpAmb { get; set; }
        public TFinNFe finNFe { get; set; }
        public TNFeInfNFeIdeIndFinal indFinal { get; set; }
        public TNFeInfNFeIdeIndPres indPres { get; set; }
        public TProcEmi procEmi { get; set; }
        public string verProc { get; set; }
        public string dhCont { get; set; }
        public string xJust { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeIdeNFref {
        [System.Xml.Serialization.XmlElementAttribute("refCTe", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("refECF", typeof(TNFeInfNFeIdeNFrefRefECF))]
        [System.Xml.Serialization.XmlElementAttribute("refNF", typeof(TNFeInfNFeIdeNFrefRefNF))]
        [System.Xml.Serialization.XmlElementAttribute("refNFP", typeof(TNFeInfNFeIdeNFrefRefNFP))]
        [System.Xml.Serialization.XmlElementAttribute("refNFe", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public object Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType1 ItemElementName { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum ItemChoiceType1 {
        refCTe,
        refECF,
        refNF,
        refNFP,
        refNFe,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeIdeNFrefRefNF {
        public TCodUfIBGE cUF { get; set; }
        public string AAMM { get; set; }
        public string CNPJ { get; set; }
        public TNFeInfNFeIdeNFrefRefNFMod mod { get; set; }
        public string serie { get; set; }
        public string nNF { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeIdeNFrefRefNFMod {
        [System.Xml.Serialization.XmlEnumAttribute("01")]
        Item01,
        [System.Xml.Serialization.XmlEnumAttribute("02")]
        Item02,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeIdeNFrefRefNFP {
        public TCodUfIBGE cUF { get; set; }
        public string AAMM { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType ItemElementName { get; set; }
        public string IE { get; set; }
        public TNFeInfNFeIdeNFrefRefNFPMod mod { get; set; }
        public string serie { get; set; }
        public string nNF { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum ItemChoiceType {
        CNPJ,
        CPF,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeIdeNFrefRefNFPMod {
        [System.Xml.Serialization.XmlEnumAttribute("04")]
        Item04,
        [System.Xml.Serialization.XmlEnumAttribute("01")]
        Item01,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeIdeNFrefRefECF {
        public TNFeInfNFeIdeNFrefRefECFMod mod { get; set; }
        public string nECF { get; set; }
        public string nCOO { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeIdeNFrefRefECFMod {
        [System.Xml.Serialization.XmlEnumAttribute("2B")]
        Item2B,
        [System.Xml.Serialization.XmlEnumAttribute("2C")]
        Item2C,
        [System.Xml.Serialization.XmlEnumAttribute("2D")]
        Item2D,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeEmit {
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType2 ItemElementName { get; set; }
        public string xNome { get; set; }
        public string xFant { get; set; }
        public TEnderEmi enderEmit { get; set; }
        public string IE { get; set; }
        public string IEST { get; set; }
        public string IM { get; set; }
        public string CNAE { get; set; }
        public TNFeInfNFeEmitCRT CRT { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum ItemChoiceType2 {
        CNPJ,
        CPF,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeEmitCRT {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TEnderEmi {
        public string xLgr { get; set; }
        public string nro { get; set; }
        public string xCpl { get; set; }
        public string xBairro { get; set; }
        public string cMun { get; set; }
        public string xMun { get; set; }
        public TUfEmi UF { get; set; }
        public string CEP { get; set; }
        public TEnderEmiCPais cPais { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool cPaisSpecified { get; set; }
        public TEnderEmiXPais xPais { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool xPaisSpecified { get; set; }
        public string fone { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TEnderEmiCPais {
        [System.Xml.Serialization.XmlEnumAttribute("1058")]
        Item1058,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TEnderEmiXPais {
        Brasil,
        BRASIL,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDest {
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("idEstrangeiro", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType3 ItemElementName { get; set; }
        public string xNome { get; set; }
        public TEndereco enderDest { get; set; }
        public TNFeInfNFeDestIndIEDest indIEDest { get; set; }
        public string IE { get; set; }
        public string ISUF { get; set; }
        public string IM { get; set; }
        public string email { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum ItemChoiceType3 {
        CNPJ,
        CPF,
        idEstrangeiro,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDestIndIEDest {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("9")]
        Item9,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TEndereco {
        public string xLgr { get; set; }
        public string nro { get; set; }
        public string xCpl { get; set; }
        public string xBairro { get; set; }
        public string cMun { get; set; }
        public string xMun { get; set; }
        public TUf UF { get; set; }
        public string CEP { get; set; }
        public Tpais cPais { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool cPaisSpecified { get; set; }
        public string xPais { get; set; }
        public string fone { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TLocal {
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType4 ItemElementName { get; set; }
        public string xNome { get; set; }
        public string xLgr { get; set; }
        public string nro { get; set; }
        public string xCpl { get; set; }
        public string xBairro { get; set; }
        public string cMun { get; set; }
        public string xMun { get; set; }
        public TUf UF { get; set; }
        public string CEP { get; set; }
        public string fone { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum ItemChoiceType4 {
        CNPJ,
        CPF,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeAutXML {
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType5 ItemElementName { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum ItemChoiceType5 {
        CNPJ,
        CPF,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDet {
        public TNFeInfNFeDetProd prod { get; set; }
        public TNFeInfNFeDetImposto imposto { get; set; }
        public string infAdProd { get; set; }
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string nItem { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetProd {
        public string cProd { get; set; }
        public string cEAN { get; set; }
        public string xProd { get; set; }
        public string NCM { get; set; }
        public string CEST { get; set; }
        public string EXTIPI { get; set; }
        public TCfop CFOP { get; set; }
        public string uCom { get; set; }
        public string qCom { get; set; }
        public string vUnCom { get; set; }
        public string vProd { get; set; }
        public string cEANTrib { get; set; }
        public string uTrib { get; set; }
        public string qTrib { get; set; }
        public string vUnTrib { get; set; }
        public string vFrete { get; set; }
        public string vSeg { get; set; }
        public string vDesc { get; set; }
        public string vOutro { get; set; }
        public TNFeInfNFeDetProdIndTot indTot { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("DI")]
        public TNFeInfNFeDetProdDI[] DI { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("detExport")]
        public TNFeInfNFeDetProdDetExport[] detExport { get; set; }
        public string xPed { get; set; }
        public string nItemPed { get; set; }
        public string nFCI { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("comb", typeof(TNFeInfNFeDetProdComb))]
        [System.Xml.Serialization.XmlElementAttribute("med", typeof(TNFeInfNFeDetProdMed))]
        [System.Xml.Serialization.XmlElementAttribute("veicProd", typeof(TNFeInfNFeDetProdVeicProd))]
        public object[] Items { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetProdIndTot {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetProdDI {
        public string nDI { get; set; }
        public string dDI { get; set; }
        public string xLocDesemb { get; set; }
        public TUfEmi UFDesemb { get; set; }
        public string dDesemb { get; set; }
        public TNFeInfNFeDetProdDITpViaTransp tpViaTransp { get; set; }
        public string vAFRMM { get; set; }
        public TNFeInfNFeDetProdDITpIntermedio tpIntermedio { get; set; }
        public string CNPJ { get; set; }
        public TUfEmi UFTerceiro { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool UFTerceiroSpecified { get; set; }
        public string cExportador { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("adi")]
        public TNFeInfNFeDetProdDIAdi[] adi { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetProdDITpViaTransp {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
        [System.Xml.Serialization.XmlEnumAttribute("6")]
        Item6,
        [System.Xml.Serialization.XmlEnumAttribute("7")]
        Item7,
        [System.Xml.Serialization.XmlEnumAttribute("8")]
        Item8,
        [System.Xml.Serialization.XmlEnumAttribute("9")]
        Item9,
        [System.Xml.Serialization.XmlEnumAttribute("10")]
        Item10,
        [System.Xml.Serialization.XmlEnumAttribute("11")]
        Item11,
        [System.Xml.Serialization.XmlEnumAttribute("12")]
        Item12,
        [System.Xml.Serialization.XmlEnumAttribute("13")]
        Item13,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetProdDITpIntermedio {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetProdDIAdi {
        public string nAdicao { get; set; }
        public string nSeqAdic { get; set; }
        public string cFabricante { get; set; }
        public string vDescDI { get; set; }
        public string nDraw { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetProdDetExport {
        public string nDraw { get; set; }
        public TNFeInfNFeDetProdDetExportExportInd exportInd { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetProdDetExportExportInd {
        public string nRE { get; set; }
        public string chNFe { get; set; }
        public string qExport { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetProdRastro {
        public string nLote { get; set; }
        public string qLote { get; set; }
        public string dFab { get; set; }
        public string dVal { get; set; }
        public string cAgreg { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetProdMed {
        public string nLote { get; set; }
        public string qLote { get; set; }
        public string dFab { get; set; }
        public string dVal { get; set; }
        public string vPMC { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetProdComb {
        public string cProdANP { get; set; }
        public string pMixGN { get; set; }
        public string CODIF { get; set; }
        public string qTemp { get; set; }
        public TUf UFCons { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetProdVeicProd {
        public TNFeInfNFeDetProdVeicProdTpOp tpOp { get; set; }
        public string chassi { get; set; }
        public string cCor { get; set; }
        public string xCor { get; set; }
        public string pot { get; set; }
        public string cilin { get; set; }
        public string pesoL { get; set; }
        public string pesoB { get; set; }
        public string nSerie { get; set; }
        public string tpComb { get; set; }
        public string nMotor { get; set; }
        public string CMT { get; set; }
        public string dist { get; set; }
        public string anoMod { get; set; }
        public string anoFab { get; set; }
        public string tpPint { get; set; }
        public string tpVeic { get; set; }
        public string espVeic { get; set; }
        public TNFeInfNFeDetProdVeicProdVIN VIN { get; set; }
        public TNFeInfNFeDetProdVeicProdCondVeic condVeic { get; set; }
        public string cMod { get; set; }
        public string cCorDENATRAN { get; set; }
        public string lota { get; set; }
        public TNFeInfNFeDetProdVeicProdTpRest tpRest { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetProdVeicProdTpOp {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetProdVeicProdVIN {
        R,
        N,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetProdVeicProdCondVeic {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetProdVeicProdTpRest {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("9")]
        Item9,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImposto {
        public string vTotTrib { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("ICMS", typeof(TNFeInfNFeDetImpostoICMS))]
        [System.Xml.Serialization.XmlElementAttribute("II", typeof(TNFeInfNFeDetImpostoII))]
        [System.Xml.Serialization.XmlElementAttribute("IPI", typeof(TIpi))]
        [System.Xml.Serialization.XmlElementAttribute("ISSQN", typeof(TNFeInfNFeDetImpostoISSQN))]
        public object[] Items { get; set; }
        public TNFeInfNFeDetImpostoPIS PIS { get; set; }
        public TNFeInfNFeDetImpostoPISST PISST { get; set; }
        public TNFeInfNFeDetImpostoCOFINS COFINS { get; set; }
        public TNFeInfNFeDetImpostoCOFINSST COFINSST { get; set; }
        public TNFeInfNFeDetImpostoICMSUFDest ICMSUFDest { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMS {
        [System.Xml.Serialization.XmlElementAttribute("ICMS00", typeof(TNFeInfNFeDetImpostoICMSICMS00))]
        [System.Xml.Serialization.XmlElementAttribute("ICMS10", typeof(TNFeInfNFeDetImpostoICMSICMS10))]
        [System.Xml.Serialization.XmlElementAttribute("ICMS20", typeof(TNFeInfNFeDetImpostoICMSICMS20))]
        [System.Xml.Serialization.XmlElementAttribute("ICMS30", typeof(TNFeInfNFeDetImpostoICMSICMS30))]
        [System.Xml.Serialization.XmlElementAttribute("ICMS40", typeof(TNFeInfNFeDetImpostoICMSICMS40))]
        [System.Xml.Serialization.XmlElementAttribute("ICMS51", typeof(TNFeInfNFeDetImpostoICMSICMS51))]
        [System.Xml.Serialization.XmlElementAttribute("ICMS60", typeof(TNFeInfNFeDetImpostoICMSICMS60))]
        [System.Xml.Serialization.XmlElementAttribute("ICMS70", typeof(TNFeInfNFeDetImpostoICMSICMS70))]
        [System.Xml.Serialization.XmlElementAttribute("ICMS90", typeof(TNFeInfNFeDetImpostoICMSICMS90))]
        [System.Xml.Serialization.XmlElementAttribute("ICMSSN101", typeof(TNFeInfNFeDetImpostoICMSICMSSN101))]
        [System.Xml.Serialization.XmlElementAttribute("ICMSSN102", typeof(TNFeInfNFeDetImpostoICMSICMSSN102))]
        [System.Xml.Serialization.XmlElementAttribute("ICMSSN201", typeof(TNFeInfNFeDetImpostoICMSICMSSN201))]
        [System.Xml.Serialization.XmlElementAttribute("ICMSSN202", typeof(TNFeInfNFeDetImpostoICMSICMSSN202))]
        [System.Xml.Serialization.XmlElementAttribute("ICMSSN500", typeof(TNFeInfNFeDetImpostoICMSICMSSN500))]
        [System.Xml.Serialization.XmlElementAttribute("ICMSSN900", typeof(TNFeInfNFeDetImpostoICMSICMSSN900))]
        [System.Xml.Serialization.XmlElementAttribute("ICMSST", typeof(TNFeInfNFeDetImpostoICMSICMSST))]
        public object Item { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMS00 {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS00CST CST { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS00ModBC modBC { get; set; }
        public string vBC { get; set; }
        public string pICMS { get; set; }
        public string vICMS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS00CST {
        [System.Xml.Serialization.XmlEnumAttribute("00")]
        Item00,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS00ModBC {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMS10 {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS10CST CST { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS10ModBC modBC { get; set; }
        public string vBC { get; set; }
        public string pICMS { get; set; }
        public string vICMS { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS10ModBCST modBCST { get; set; }
        public string pMVAST { get; set; }
        public string pRedBCST { get; set; }
        public string vBCST { get; set; }
        public string pICMSST { get; set; }
        public string vICMSST { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS10CST {
        [System.Xml.Serialization.XmlEnumAttribute("10")]
        Item10,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS10ModBC {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS10ModBCST {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
        [System.Xml.Serialization.XmlEnumAttribute("6")]
        Item6,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMS20 {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS20CST CST { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS20ModBC modBC { get; set; }
        public string pRedBC { get; set; }
        public string vBC { get; set; }
        public string pICMS { get; set; }
        public string vICMS { get; set; }
        public string vICMSDeson { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS20MotDesICMS motDesICMS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS20CST {
        [System.Xml.Serialization.XmlEnumAttribute("20")]
        Item20,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS20ModBC {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS20MotDesICMS {
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("9")]
        Item9,
        [System.Xml.Serialization.XmlEnumAttribute("12")]
        Item12,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMS30 {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS30CST CST { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS30ModBCST modBCST { get; set; }
        public string pMVAST { get; set; }
        public string pRedBCST { get; set; }
        public string vBCST { get; set; }
        public string pICMSST { get; set; }
        public string vICMSST { get; set; }
        public string vICMSDeson { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS30MotDesICMS motDesICMS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS30CST {
        [System.Xml.Serialization.XmlEnumAttribute("30")]
        Item30,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS30ModBCST {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
        [System.Xml.Serialization.XmlEnumAttribute("6")]
        Item6,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS30MotDesICMS {
        [System.Xml.Serialization.XmlEnumAttribute("6")]
        Item6,
        [System.Xml.Serialization.XmlEnumAttribute("7")]
        Item7,
        [System.Xml.Serialization.XmlEnumAttribute("9")]
        Item9,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMS40 {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS40CST CST { get; set; }
        public string vICMSDeson { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS40MotDesICMS motDesICMS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS40CST {
        [System.Xml.Serialization.XmlEnumAttribute("40")]
        Item40,
        [System.Xml.Serialization.XmlEnumAttribute("41")]
        Item41,
        [System.Xml.Serialization.XmlEnumAttribute("50")]
        Item50,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS40MotDesICMS {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
        [System.Xml.Serialization.XmlEnumAttribute("6")]
        Item6,
        [System.Xml.Serialization.XmlEnumAttribute("7")]
        Item7,
        [System.Xml.Serialization.XmlEnumAttribute("8")]
        Item8,
        [System.Xml.Serialization.XmlEnumAttribute("9")]
        Item9,
        [System.Xml.Serialization.XmlEnumAttribute("10")]
        Item10,
        [System.Xml.Serialization.XmlEnumAttribute("11")]
        Item11,
        [System.Xml.Serialization.XmlEnumAttribute("16")]
        Item16,
        [System.Xml.Serialization.XmlEnumAttribute("90")]
        Item90,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMS51 {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS51CST CST { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS51ModBC modBC { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool modBCSpecified { get; set; }
        public string pRedBC { get; set; }
        public string vBC { get; set; }
        public string pICMS { get; set; }
        public string vICMSOp { get; set; }
        public string pDif { get; set; }
        public string vICMSDif { get; set; }
        public string vICMS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS51CST {
        [System.Xml.Serialization.XmlEnumAttribute("51")]
        Item51,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS51ModBC {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMS60 {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS60CST CST { get; set; }
        public string vBCSTRet { get; set; }
        public string vICMSSTRet { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS60CST {
        [System.Xml.Serialization.XmlEnumAttribute("60")]
        Item60,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMS70 {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS70CST CST { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS70ModBC modBC { get; set; }
        public string pRedBC { get; set; }
        public string vBC { get; set; }
        public string pICMS { get; set; }
        public string vICMS { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS70ModBCST modBCST { get; set; }
        public string pMVAST { get; set; }
        public string pRedBCST { get; set; }
        public string vBCST { get; set; }
        public string pICMSST { get; set; }
        public string vICMSST { get; set; }
        public string vICMSDeson { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS70MotDesICMS motDesICMS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS70CST {
        [System.Xml.Serialization.XmlEnumAttribute("70")]
        Item70,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS70ModBC {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS70ModBCST {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
        [System.Xml.Serialization.XmlEnumAttribute("6")]
        Item6,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS70MotDesICMS {
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("9")]
        Item9,
        [System.Xml.Serialization.XmlEnumAttribute("12")]
        Item12,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMS90 {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS90CST CST { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS90ModBC modBC { get; set; }
        public string vBC { get; set; }
        public string pRedBC { get; set; }
        public string pICMS { get; set; }
        public string vICMS { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS90ModBCST modBCST { get; set; }
        public string pMVAST { get; set; }
        public string pRedBCST { get; set; }
        public string vBCST { get; set; }
        public string pICMSST { get; set; }
        public string vICMSST { get; set; }
        public string vICMSDeson { get; set; }
        public TNFeInfNFeDetImpostoICMSICMS90MotDesICMS motDesICMS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS90CST {
        [System.Xml.Serialization.XmlEnumAttribute("90")]
        Item90,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS90ModBC {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS90ModBCST {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
        [System.Xml.Serialization.XmlEnumAttribute("6")]
        Item6,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMS90MotDesICMS {
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("9")]
        Item9,
        [System.Xml.Serialization.XmlEnumAttribute("12")]
        Item12,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMSSN101 {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMSSN101CSOSN CSOSN { get; set; }
        public string pCredSN { get; set; }
        public string vCredICMSSN { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMSSN101CSOSN {
        [System.Xml.Serialization.XmlEnumAttribute("101")]
        Item101,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMSSN102 {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMSSN102CSOSN CSOSN { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMSSN102CSOSN {
        [System.Xml.Serialization.XmlEnumAttribute("102")]
        Item102,
        [System.Xml.Serialization.XmlEnumAttribute("103")]
        Item103,
        [System.Xml.Serialization.XmlEnumAttribute("300")]
        Item300,
        [System.Xml.Serialization.XmlEnumAttribute("400")]
        Item400,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMSSN201 {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMSSN201CSOSN CSOSN { get; set; }
        public TNFeInfNFeDetImpostoICMSICMSSN201ModBCST modBCST { get; set; }
        public string pMVAST { get; set; }
        public string pRedBCST { get; set; }
        public string vBCST { get; set; }
        public string pICMSST { get; set; }
        public string vICMSST { get; set; }
        public string pCredSN { get; set; }
        public string vCredICMSSN { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMSSN201CSOSN {
        [System.Xml.Serialization.XmlEnumAttribute("201")]
        Item201,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMSSN201ModBCST {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
        [System.Xml.Serialization.XmlEnumAttribute("6")]
        Item6,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMSSN202 {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMSSN202CSOSN CSOSN { get; set; }
        public TNFeInfNFeDetImpostoICMSICMSSN202ModBCST modBCST { get; set; }
        public string pMVAST { get; set; }
        public string pRedBCST { get; set; }
        public string vBCST { get; set; }
        public string pICMSST { get; set; }
        public string vICMSST { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMSSN202CSOSN {
        [System.Xml.Serialization.XmlEnumAttribute("202")]
        Item202,
        [System.Xml.Serialization.XmlEnumAttribute("203")]
        Item203,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMSSN202ModBCST {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
        [System.Xml.Serialization.XmlEnumAttribute("6")]
        Item6,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMSSN500 {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMSSN500CSOSN CSOSN { get; set; }
        public string vBCSTRet { get; set; }
        public string vICMSSTRet { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMSSN500CSOSN {
        [System.Xml.Serialization.XmlEnumAttribute("500")]
        Item500,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMSSN900 {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMSSN900CSOSN CSOSN { get; set; }
        public TNFeInfNFeDetImpostoICMSICMSSN900ModBC modBC { get; set; }
        public string vBC { get; set; }
        public string pRedBC { get; set; }
        public string pICMS { get; set; }
        public string vICMS { get; set; }
        public TNFeInfNFeDetImpostoICMSICMSSN900ModBCST modBCST { get; set; }
        public string pMVAST { get; set; }
        public string pRedBCST { get; set; }
        public string vBCST { get; set; }
        public string pICMSST { get; set; }
        public string vICMSST { get; set; }
        public string pCredSN { get; set; }
        public string vCredICMSSN { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMSSN900CSOSN {
        [System.Xml.Serialization.XmlEnumAttribute("900")]
        Item900,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMSSN900ModBC {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMSSN900ModBCST {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
        [System.Xml.Serialization.XmlEnumAttribute("6")]
        Item6,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSICMSST {
        public Torig orig { get; set; }
        public TNFeInfNFeDetImpostoICMSICMSSTCST CST { get; set; }
        public string vBCSTRet { get; set; }
        public string vICMSSTRet { get; set; }
        public string vBCSTDest { get; set; }
        public string vICMSSTDest { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSICMSSTCST {
        [System.Xml.Serialization.XmlEnumAttribute("41")]
        Item41,
        [System.Xml.Serialization.XmlEnumAttribute("60")]
        Item60,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum Torig {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
        [System.Xml.Serialization.XmlEnumAttribute("6")]
        Item6,
        [System.Xml.Serialization.XmlEnumAttribute("7")]
        Item7,
        [System.Xml.Serialization.XmlEnumAttribute("8")]
        Item8,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TIpi {
        public string clEnq { get; set; }
        public string CNPJProd { get; set; }
        public string cSelo { get; set; }
        public string qSelo { get; set; }
        public string cEnq { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("IPINT", typeof(TIpiIPINT))]
        [System.Xml.Serialization.XmlElementAttribute("IPITrib", typeof(TIpiIPITrib))]
        public object Item { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TIpiIPITrib {
        public TIpiIPITribCST CST { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("pIPI", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("qUnid", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vBC", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vUnid", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
        public string[] Items { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemsChoiceType[] ItemsElementName { get; set; }
        public string vIPI { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum ItemsChoiceType {
        pIPI,
        qUnid,
        vBC,
        vUnid,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TIpiIPITribCST {
        [System.Xml.Serialization.XmlEnumAttribute("00")]
        Item00,
        [System.Xml.Serialization.XmlEnumAttribute("49")]
        Item49,
        [System.Xml.Serialization.XmlEnumAttribute("50")]
        Item50,
        [System.Xml.Serialization.XmlEnumAttribute("99")]
        Item99,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TIpiIPINT {
        public TIpiIPINTCST CST { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TIpiIPINTCST {
        [System.Xml.Serialization.XmlEnumAttribute("01")]
        Item01,
        [System.Xml.Serialization.XmlEnumAttribute("02")]
        Item02,
        [System.Xml.Serialization.XmlEnumAttribute("03")]
        Item03,
        [System.Xml.Serialization.XmlEnumAttribute("04")]
        Item04,
        [System.Xml.Serialization.XmlEnumAttribute("05")]
        Item05,
        [System.Xml.Serialization.XmlEnumAttribute("51")]
        Item51,
        [System.Xml.Serialization.XmlEnumAttribute("52")]
        Item52,
        [System.Xml.Serialization.XmlEnumAttribute("53")]
        Item53,
        [System.Xml.Serialization.XmlEnumAttribute("54")]
        Item54,
        [System.Xml.Serialization.XmlEnumAttribute("55")]
        Item55,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoII {
        public string vBC { get; set; }
        public string vDespAdu { get; set; }
        public string vII { get; set; }
        public string vIOF { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoISSQN {
        public string vBC { get; set; }
        public string vAliq { get; set; }
        public string vISSQN { get; set; }
        public string cMunFG { get; set; }
        public TCListServ cListServ { get; set; }
        public string vDeducao { get; set; }
        public string vOutro { get; set; }
        public string vDescIncond { get; set; }
        public string vDescCond { get; set; }
        public string vISSRet { get; set; }
        public TNFeInfNFeDetImpostoISSQNIndISS indISS { get; set; }
        public string cServico { get; set; }
        public string cMun { get; set; }
        public string cPais { get; set; }
        public string nProcesso { get; set; }
        public TNFeInfNFeDetImpostoISSQNIndIncentivo indIncentivo { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoISSQNIndISS {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
        [System.Xml.Serialization.XmlEnumAttribute("6")]
        Item6,
        [System.Xml.Serialization.XmlEnumAttribute("7")]
        Item7,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoISSQNIndIncentivo {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TCListServ {
        [System.Xml.Serialization.XmlEnumAttribute("01.01")]
        Item0101,
        [System.Xml.Serialization.XmlEnumAttribute("01.02")]
        Item0102,
        [System.Xml.Serialization.XmlEnumAttribute("01.03")]
        Item0103,
        [System.Xml.Serialization.XmlEnumAttribute("01.04")]
        Item0104,
        [System.Xml.Serialization.XmlEnumAttribute("01.05")]
        Item0105,
        [System.Xml.Serialization.XmlEnumAttribute("01.06")]
        Item0106,
        [System.Xml.Serialization.XmlEnumAttribute("01.07")]
        Item0107,
        [System.Xml.Serialization.XmlEnumAttribute("01.08")]
        Item0108,
        [System.Xml.Serialization.XmlEnumAttribute("01.09")]
        Item0109,
        [System.Xml.Serialization.XmlEnumAttribute("02.01")]
        Item0201,
        [System.Xml.Serialization.XmlEnumAttribute("03.02")]
        Item0302,
        [System.Xml.Serialization.XmlEnumAttribute("03.03")]
        Item0303,
        [System.Xml.Serialization.XmlEnumAttribute("03.04")]
        Item0304,
        [System.Xml.Serialization.XmlEnumAttribute("03.05")]
        Item0305,
        [System.Xml.Serialization.XmlEnumAttribute("04.01")]
        Item0401,
        [System.Xml.Serialization.XmlEnumAttribute("04.02")]
        Item0402,
        [System.Xml.Serialization.XmlEnumAttribute("04.03")]
        Item0403,
        [System.Xml.Serialization.XmlEnumAttribute("04.04")]
        Item0404,
        [System.Xml.Serialization.XmlEnumAttribute("04.05")]
        Item0405,
        [System.Xml.Serialization.XmlEnumAttribute("04.06")]
        Item0406,
        [System.Xml.Serialization.XmlEnumAttribute("04.07")]
        Item0407,
        [System.Xml.Serialization.XmlEnumAttribute("04.08")]
        Item0408,
        [System.Xml.Serialization.XmlEnumAttribute("04.09")]
        Item0409,
        [System.Xml.Serialization.XmlEnumAttribute("04.10")]
        Item0410,
        [System.Xml.Serialization.XmlEnumAttribute("04.11")]
        Item0411,
        [System.Xml.Serialization.XmlEnumAttribute("04.12")]
        Item0412,
        [System.Xml.Serialization.XmlEnumAttribute("04.13")]
        Item0413,
        [System.Xml.Serialization.XmlEnumAttribute("04.14")]
        Item0414,
        [System.Xml.Serialization.XmlEnumAttribute("04.15")]
        Item0415,
        [System.Xml.Serialization.XmlEnumAttribute("04.16")]
        Item0416,
        [System.Xml.Serialization.XmlEnumAttribute("04.17")]
        Item0417,
        [System.Xml.Serialization.XmlEnumAttribute("04.18")]
        Item0418,
        [System.Xml.Serialization.XmlEnumAttribute("04.19")]
        Item0419,
        [System.Xml.Serialization.XmlEnumAttribute("04.20")]
        Item0420,
        [System.Xml.Serialization.XmlEnumAttribute("04.21")]
        Item0421,
        [System.Xml.Serialization.XmlEnumAttribute("04.22")]
        Item0422,
        [System.Xml.Serialization.XmlEnumAttribute("04.23")]
        Item0423,
        [System.Xml.Serialization.XmlEnumAttribute("05.01")]
        Item0501,
        [System.Xml.Serialization.XmlEnumAttribute("05.02")]
        Item0502,
        [System.Xml.Serialization.XmlEnumAttribute("05.03")]
        Item0503,
        [System.Xml.Serialization.XmlEnumAttribute("05.04")]
        Item0504,
        [System.Xml.Serialization.XmlEnumAttribute("05.05")]
        Item0505,
        [System.Xml.Serialization.XmlEnumAttribute("05.06")]
        Item0506,
        [System.Xml.Serialization.XmlEnumAttribute("05.07")]
        Item0507,
        [System.Xml.Serialization.XmlEnumAttribute("05.08")]
        Item0508,
        [System.Xml.Serialization.XmlEnumAttribute("05.09")]
        Item0509,
        [System.Xml.Serialization.XmlEnumAttribute("06.01")]
        Item0601,
        [System.Xml.Serialization.XmlEnumAttribute("06.02")]
        Item0602,
        [System.Xml.Serialization.XmlEnumAttribute("06.03")]
        Item0603,
        [System.Xml.Serialization.XmlEnumAttribute("06.04")]
        Item0604,
        [System.Xml.Serialization.XmlEnumAttribute("06.05")]
        Item0605,
        [System.Xml.Serialization.XmlEnumAttribute("06.06")]
        Item0606,
        [System.Xml.Serialization.XmlEnumAttribute("07.01")]
        Item0701,
        [System.Xml.Serialization.XmlEnumAttribute("07.02")]
        Item0702,
        [System.Xml.Serialization.XmlEnumAttribute("07.03")]
        Item0703,
        [System.Xml.Serialization.XmlEnumAttribute("07.04")]
        Item0704,
        [System.Xml.Serialization.XmlEnumAttribute("07.05")]
        Item0705,
        [System.Xml.Serialization.XmlEnumAttribute("07.06")]
        Item0706,
        [System.Xml.Serialization.XmlEnumAttribute("07.07")]
        Item0707,
        [System.Xml.Serialization.XmlEnumAttribute("07.08")]
        Item0708,
        [System.Xml.Serialization.XmlEnumAttribute("07.09")]
        Item0709,
        [System.Xml.Serialization.XmlEnumAttribute("07.10")]
        Item0710,
        [System.Xml.Serialization.XmlEnumAttribute("07.11")]
        Item0711,
        [System.Xml.Serialization.XmlEnumAttribute("07.12")]
        Item0712,
        [System.Xml.Serialization.XmlEnumAttribute("07.13")]
        Item0713,
        [System.Xml.Serialization.XmlEnumAttribute("07.14")]
        Item0714,
        [System.Xml.Serialization.XmlEnumAttribute("07.15")]
        Item0715,
        [System.Xml.Serialization.XmlEnumAttribute("07.16")]
        Item0716,
        [System.Xml.Serialization.XmlEnumAttribute("07.17")]
        Item0717,
        [System.Xml.Serialization.XmlEnumAttribute("07.18")]
        Item0718,
        [System.Xml.Serialization.XmlEnumAttribute("07.19")]
        Item0719,
        [System.Xml.Serialization.XmlEnumAttribute("07.20")]
        Item0720,
        [System.Xml.Serialization.XmlEnumAttribute("07.21")]
        Item0721,
        [System.Xml.Serialization.XmlEnumAttribute("07.22")]
        Item0722,
        [System.Xml.Serialization.XmlEnumAttribute("08.01")]
        Item0801,
        [System.Xml.Serialization.XmlEnumAttribute("08.02")]
        Item0802,
        [System.Xml.Serialization.XmlEnumAttribute("09.01")]
        Item0901,
        [System.Xml.Serialization.XmlEnumAttribute("09.02")]
        Item0902,
        [System.Xml.Serialization.XmlEnumAttribute("09.03")]
        Item0903,
        [System.Xml.Serialization.XmlEnumAttribute("10.01")]
        Item1001,
        [System.Xml.Serialization.XmlEnumAttribute("10.02")]
        Item1002,
        [System.Xml.Serialization.XmlEnumAttribute("10.03")]
        Item1003,
        [System.Xml.Serialization.XmlEnumAttribute("10.04")]
        Item1004,
        [System.Xml.Serialization.XmlEnumAttribute("10.05")]
        Item1005,
        [System.Xml.Serialization.XmlEnumAttribute("10.06")]
        Item1006,
        [System.Xml.Serialization.XmlEnumAttribute("10.07")]
        Item1007,
        [System.Xml.Serialization.XmlEnumAttribute("10.08")]
        Item1008,
        [System.Xml.Serialization.XmlEnumAttribute("10.09")]
        Item1009,
        [System.Xml.Serialization.XmlEnumAttribute("10.10")]
        Item1010,
        [System.Xml.Serialization.XmlEnumAttribute("11.01")]
        Item1101,
        [System.Xml.Serialization.XmlEnumAttribute("11.02")]
        Item1102,
        [System.Xml.Serialization.XmlEnumAttribute("11.03")]
        Item1103,
        [System.Xml.Serialization.XmlEnumAttribute("11.04")]
        Item1104,
        [System.Xml.Serialization.XmlEnumAttribute("11.05")]
        Item1105,
        [System.Xml.Serialization.XmlEnumAttribute("12.01")]
        Item1201,
        [System.Xml.Serialization.XmlEnumAttribute("12.02")]
        Item1202,
        [System.Xml.Serialization.XmlEnumAttribute("12.03")]
        Item1203,
        [System.Xml.Serialization.XmlEnumAttribute("12.04")]
        Item1204,
        [System.Xml.Serialization.XmlEnumAttribute("12.05")]
        Item1205,
        [System.Xml.Serialization.XmlEnumAttribute("12.06")]
        Item1206,
        [System.Xml.Serialization.XmlEnumAttribute("12.07")]
        Item1207,
        [System.Xml.Serialization.XmlEnumAttribute("12.08")]
        Item1208,
        [System.Xml.Serialization.XmlEnumAttribute("12.09")]
        Item1209,
        [System.Xml.Serialization.XmlEnumAttribute("12.10")]
        Item1210,
        [System.Xml.Serialization.XmlEnumAttribute("12.11")]
        Item1211,
        [System.Xml.Serialization.XmlEnumAttribute("12.12")]
        Item1212,
        [System.Xml.Serialization.XmlEnumAttribute("12.13")]
        Item1213,
        [System.Xml.Serialization.XmlEnumAttribute("12.14")]
        Item1214,
        [System.Xml.Serialization.XmlEnumAttribute("12.15")]
        Item1215,
        [System.Xml.Serialization.XmlEnumAttribute("12.16")]
        Item1216,
        [System.Xml.Serialization.XmlEnumAttribute("12.17")]
        Item1217,
        [System.Xml.Serialization.XmlEnumAttribute("13.02")]
        Item1302,
        [System.Xml.Serialization.XmlEnumAttribute("13.03")]
        Item1303,
        [System.Xml.Serialization.XmlEnumAttribute("13.04")]
        Item1304,
        [System.Xml.Serialization.XmlEnumAttribute("13.05")]
        Item1305,
        [System.Xml.Serialization.XmlEnumAttribute("14.01")]
        Item1401,
        [System.Xml.Serialization.XmlEnumAttribute("14.02")]
        Item1402,
        [System.Xml.Serialization.XmlEnumAttribute("14.03")]
        Item1403,
        [System.Xml.Serialization.XmlEnumAttribute("14.04")]
        Item1404,
        [System.Xml.Serialization.XmlEnumAttribute("14.05")]
        Item1405,
        [System.Xml.Serialization.XmlEnumAttribute("14.06")]
        Item1406,
        [System.Xml.Serialization.XmlEnumAttribute("14.07")]
        Item1407,
        [System.Xml.Serialization.XmlEnumAttribute("14.08")]
        Item1408,
        [System.Xml.Serialization.XmlEnumAttribute("14.09")]
        Item1409,
        [System.Xml.Serialization.XmlEnumAttribute("14.10")]
        Item1410,
        [System.Xml.Serialization.XmlEnumAttribute("14.11")]
        Item1411,
        [System.Xml.Serialization.XmlEnumAttribute("14.12")]
        Item1412,
        [System.Xml.Serialization.XmlEnumAttribute("14.13")]
        Item1413,
        [System.Xml.Serialization.XmlEnumAttribute("14.14")]
        Item1414,
        [System.Xml.Serialization.XmlEnumAttribute("15.01")]
        Item1501,
        [System.Xml.Serialization.XmlEnumAttribute("15.02")]
        Item1502,
        [System.Xml.Serialization.XmlEnumAttribute("15.03")]
        Item1503,
        [System.Xml.Serialization.XmlEnumAttribute("15.04")]
        Item1504,
        [System.Xml.Serialization.XmlEnumAttribute("15.05")]
        Item1505,
        [System.Xml.Serialization.XmlEnumAttribute("15.06")]
        Item1506,
        [System.Xml.Serialization.XmlEnumAttribute("15.07")]
        Item1507,
        [System.Xml.Serialization.XmlEnumAttribute("15.08")]
        Item1508,
        [System.Xml.Serialization.XmlEnumAttribute("15.09")]
        Item1509,
        [System.Xml.Serialization.XmlEnumAttribute("15.10")]
        Item1510,
        [System.Xml.Serialization.XmlEnumAttribute("15.11")]
        Item1511,
        [System.Xml.Serialization.XmlEnumAttribute("15.12")]
        Item1512,
        [System.Xml.Serialization.XmlEnumAttribute("15.13")]
        Item1513,
        [System.Xml.Serialization.XmlEnumAttribute("15.14")]
        Item1514,
        [System.Xml.Serialization.XmlEnumAttribute("15.15")]
        Item1515,
        [System.Xml.Serialization.XmlEnumAttribute("15.16")]
        Item1516,
        [System.Xml.Serialization.XmlEnumAttribute("15.17")]
        Item1517,
        [System.Xml.Serialization.XmlEnumAttribute("15.18")]
        Item1518,
        [System.Xml.Serialization.XmlEnumAttribute("16.01")]
        Item1601,
        [System.Xml.Serialization.XmlEnumAttribute("16.02")]
        Item1602,
        [System.Xml.Serialization.XmlEnumAttribute("17.01")]
        Item1701,
        [System.Xml.Serialization.XmlEnumAttribute("17.02")]
        Item1702,
        [System.Xml.Serialization.XmlEnumAttribute("17.03")]
        Item1703,
        [System.Xml.Serialization.XmlEnumAttribute("17.04")]
        Item1704,
        [System.Xml.Serialization.XmlEnumAttribute("17.05")]
        Item1705,
        [System.Xml.Serialization.XmlEnumAttribute("17.06")]
        Item1706,
        [System.Xml.Serialization.XmlEnumAttribute("17.07")]
        Item1707,
        [System.Xml.Serialization.XmlEnumAttribute("17.08")]
        Item1708,
        [System.Xml.Serialization.XmlEnumAttribute("17.09")]
        Item1709,
        [System.Xml.Serialization.XmlEnumAttribute("17.10")]
        Item1710,
        [System.Xml.Serialization.XmlEnumAttribute("17.11")]
        Item1711,
        [System.Xml.Serialization.XmlEnumAttribute("17.12")]
        Item1712,
        [System.Xml.Serialization.XmlEnumAttribute("17.13")]
        Item1713,
        [System.Xml.Serialization.XmlEnumAttribute("17.14")]
        Item1714,
        [System.Xml.Serialization.XmlEnumAttribute("17.15")]
        Item1715,
        [System.Xml.Serialization.XmlEnumAttribute("17.16")]
        Item1716,
        [System.Xml.Serialization.XmlEnumAttribute("17.17")]
        Item1717,
        [System.Xml.Serialization.XmlEnumAttribute("17.18")]
        Item1718,
        [System.Xml.Serialization.XmlEnumAttribute("17.19")]
        Item1719,
        [System.Xml.Serialization.XmlEnumAttribute("17.20")]
        Item1720,
        [System.Xml.Serialization.XmlEnumAttribute("17.21")]
        Item1721,
        [System.Xml.Serialization.XmlEnumAttribute("17.22")]
        Item1722,
        [System.Xml.Serialization.XmlEnumAttribute("17.23")]
        Item1723,
        [System.Xml.Serialization.XmlEnumAttribute("17.24")]
        Item1724,
        [System.Xml.Serialization.XmlEnumAttribute("17.25")]
        Item1725,
        [System.Xml.Serialization.XmlEnumAttribute("18.01")]
        Item1801,
        [System.Xml.Serialization.XmlEnumAttribute("19.01")]
        Item1901,
        [System.Xml.Serialization.XmlEnumAttribute("20.01")]
        Item2001,
        [System.Xml.Serialization.XmlEnumAttribute("21.01")]
        Item2101,
        [System.Xml.Serialization.XmlEnumAttribute("22.01")]
        Item2201,
        [System.Xml.Serialization.XmlEnumAttribute("23.01")]
        Item2301,
        [System.Xml.Serialization.XmlEnumAttribute("24.01")]
        Item2401,
        [System.Xml.Serialization.XmlEnumAttribute("25.01")]
        Item2501,
        [System.Xml.Serialization.XmlEnumAttribute("26.01")]
        Item2601,
        [System.Xml.Serialization.XmlEnumAttribute("27.01")]
        Item2701,
        [System.Xml.Serialization.XmlEnumAttribute("28.01")]
        Item2801,
        [System.Xml.Serialization.XmlEnumAttribute("29.01")]
        Item2901,
        [System.Xml.Serialization.XmlEnumAttribute("30.01")]
        Item3001,
        [System.Xml.Serialization.XmlEnumAttribute("31.01")]
        Item3101,
        [System.Xml.Serialization.XmlEnumAttribute("32.01")]
        Item3201,
        [System.Xml.Serialization.XmlEnumAttribute("33.01")]
        Item3301,
        [System.Xml.Serialization.XmlEnumAttribute("34.01")]
        Item3401,
        [System.Xml.Serialization.XmlEnumAttribute("35.01")]
        Item3501,
        [System.Xml.Serialization.XmlEnumAttribute("36.01")]
        Item3601,
        [System.Xml.Serialization.XmlEnumAttribute("37.01")]
        Item3701,
        [System.Xml.Serialization.XmlEnumAttribute("38.01")]
        Item3801,
        [System.Xml.Serialization.XmlEnumAttribute("39.01")]
        Item3901,
        [System.Xml.Serialization.XmlEnumAttribute("40.01")]
        Item4001,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoPIS {
        [System.Xml.Serialization.XmlElementAttribute("PISAliq", typeof(TNFeInfNFeDetImpostoPISPISAliq))]
        [System.Xml.Serialization.XmlElementAttribute("PISNT", typeof(TNFeInfNFeDetImpostoPISPISNT))]
        [System.Xml.Serialization.XmlElementAttribute("PISOutr", typeof(TNFeInfNFeDetImpostoPISPISOutr))]
        [System.Xml.Serialization.XmlElementAttribute("PISQtde", typeof(TNFeInfNFeDetImpostoPISPISQtde))]
        public object Item { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoPISPISAliq {
        public TNFeInfNFeDetImpostoPISPISAliqCST CST { get; set; }
        public string vBC { get; set; }
        public string pPIS { get; set; }
        public string vPIS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoPISPISAliqCST {
        [System.Xml.Serialization.XmlEnumAttribute("01")]
        Item01,
        [System.Xml.Serialization.XmlEnumAttribute("02")]
        Item02,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoPISPISQtde {
        public TNFeInfNFeDetImpostoPISPISQtdeCST CST { get; set; }
        public string qBCProd { get; set; }
        public string vAliqProd { get; set; }
        public string vPIS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoPISPISQtdeCST {
        [System.Xml.Serialization.XmlEnumAttribute("03")]
        Item03,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoPISPISNT {
        public TNFeInfNFeDetImpostoPISPISNTCST CST { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoPISPISNTCST {
        [System.Xml.Serialization.XmlEnumAttribute("04")]
        Item04,
        [System.Xml.Serialization.XmlEnumAttribute("05")]
        Item05,
        [System.Xml.Serialization.XmlEnumAttribute("06")]
        Item06,
        [System.Xml.Serialization.XmlEnumAttribute("07")]
        Item07,
        [System.Xml.Serialization.XmlEnumAttribute("08")]
        Item08,
        [System.Xml.Serialization.XmlEnumAttribute("09")]
        Item09,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoPISPISOutr {
        public TNFeInfNFeDetImpostoPISPISOutrCST CST { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("pPIS", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("qBCProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vAliqProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vBC", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
        public string[] Items { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemsChoiceType1[] ItemsElementName { get; set; }
        public string vPIS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum ItemsChoiceType1 {
        pPIS,
        qBCProd,
        vAliqProd,
        vBC,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoPISPISOutrCST {
        [System.Xml.Serialization.XmlEnumAttribute("49")]
        Item49,
        [System.Xml.Serialization.XmlEnumAttribute("50")]
        Item50,
        [System.Xml.Serialization.XmlEnumAttribute("51")]
        Item51,
        [System.Xml.Serialization.XmlEnumAttribute("52")]
        Item52,
        [System.Xml.Serialization.XmlEnumAttribute("53")]
        Item53,
        [System.Xml.Serialization.XmlEnumAttribute("54")]
        Item54,
        [System.Xml.Serialization.XmlEnumAttribute("55")]
        Item55,
        [System.Xml.Serialization.XmlEnumAttribute("56")]
        Item56,
        [System.Xml.Serialization.XmlEnumAttribute("60")]
        Item60,
        [System.Xml.Serialization.XmlEnumAttribute("61")]
        Item61,
        [System.Xml.Serialization.XmlEnumAttribute("62")]
        Item62,
        [System.Xml.Serialization.XmlEnumAttribute("63")]
        Item63,
        [System.Xml.Serialization.XmlEnumAttribute("64")]
        Item64,
        [System.Xml.Serialization.XmlEnumAttribute("65")]
        Item65,
        [System.Xml.Serialization.XmlEnumAttribute("66")]
        Item66,
        [System.Xml.Serialization.XmlEnumAttribute("67")]
        Item67,
        [System.Xml.Serialization.XmlEnumAttribute("70")]
        Item70,
        [System.Xml.Serialization.XmlEnumAttribute("71")]
        Item71,
        [System.Xml.Serialization.XmlEnumAttribute("72")]
        Item72,
        [System.Xml.Serialization.XmlEnumAttribute("73")]
        Item73,
        [System.Xml.Serialization.XmlEnumAttribute("74")]
        Item74,
        [System.Xml.Serialization.XmlEnumAttribute("75")]
        Item75,
        [System.Xml.Serialization.XmlEnumAttribute("98")]
        Item98,
        [System.Xml.Serialization.XmlEnumAttribute("99")]
        Item99,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoPISST {
        [System.Xml.Serialization.XmlElementAttribute("pPIS", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("qBCProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vAliqProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vBC", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
        public string[] Items { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemsChoiceType2[] ItemsElementName { get; set; }
        public string vPIS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum ItemsChoiceType2 {
        pPIS,
        qBCProd,
        vAliqProd,
        vBC,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoCOFINS {
        [System.Xml.Serialization.XmlElementAttribute("COFINSAliq", typeof(TNFeInfNFeDetImpostoCOFINSCOFINSAliq))]
        [System.Xml.Serialization.XmlElementAttribute("COFINSNT", typeof(TNFeInfNFeDetImpostoCOFINSCOFINSNT))]
        [System.Xml.Serialization.XmlElementAttribute("COFINSOutr", typeof(TNFeInfNFeDetImpostoCOFINSCOFINSOutr))]
        [System.Xml.Serialization.XmlElementAttribute("COFINSQtde", typeof(TNFeInfNFeDetImpostoCOFINSCOFINSQtde))]
        public object Item { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoCOFINSCOFINSAliq {
        public TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST CST { get; set; }
        public string vBC { get; set; }
        public string pCOFINS { get; set; }
        public string vCOFINS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoCOFINSCOFINSAliqCST {
        [System.Xml.Serialization.XmlEnumAttribute("01")]
        Item01,
        [System.Xml.Serialization.XmlEnumAttribute("02")]
        Item02,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoCOFINSCOFINSQtde {
        public TNFeInfNFeDetImpostoCOFINSCOFINSQtdeCST CST { get; set; }
        public string qBCProd { get; set; }
        public string vAliqProd { get; set; }
        public string vCOFINS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoCOFINSCOFINSQtdeCST {
        [System.Xml.Serialization.XmlEnumAttribute("03")]
        Item03,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoCOFINSCOFINSNT {
        public TNFeInfNFeDetImpostoCOFINSCOFINSNTCST CST { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoCOFINSCOFINSNTCST {
        [System.Xml.Serialization.XmlEnumAttribute("04")]
        Item04,
        [System.Xml.Serialization.XmlEnumAttribute("05")]
        Item05,
        [System.Xml.Serialization.XmlEnumAttribute("06")]
        Item06,
        [System.Xml.Serialization.XmlEnumAttribute("07")]
        Item07,
        [System.Xml.Serialization.XmlEnumAttribute("08")]
        Item08,
        [System.Xml.Serialization.XmlEnumAttribute("09")]
        Item09,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoCOFINSCOFINSOutr {
        public TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST CST { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("pCOFINS", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("qBCProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vAliqProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vBC", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
        public string[] Items { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemsChoiceType3[] ItemsElementName { get; set; }
        public string vCOFINS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum ItemsChoiceType3 {
        pCOFINS,
        qBCProd,
        vAliqProd,
        vBC,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoCOFINSCOFINSOutrCST {
        [System.Xml.Serialization.XmlEnumAttribute("49")]
        Item49,
        [System.Xml.Serialization.XmlEnumAttribute("50")]
        Item50,
        [System.Xml.Serialization.XmlEnumAttribute("51")]
        Item51,
        [System.Xml.Serialization.XmlEnumAttribute("52")]
        Item52,
        [System.Xml.Serialization.XmlEnumAttribute("53")]
        Item53,
        [System.Xml.Serialization.XmlEnumAttribute("54")]
        Item54,
        [System.Xml.Serialization.XmlEnumAttribute("55")]
        Item55,
        [System.Xml.Serialization.XmlEnumAttribute("56")]
        Item56,
        [System.Xml.Serialization.XmlEnumAttribute("60")]
        Item60,
        [System.Xml.Serialization.XmlEnumAttribute("61")]
        Item61,
        [System.Xml.Serialization.XmlEnumAttribute("62")]
        Item62,
        [System.Xml.Serialization.XmlEnumAttribute("63")]
        Item63,
        [System.Xml.Serialization.XmlEnumAttribute("64")]
        Item64,
        [System.Xml.Serialization.XmlEnumAttribute("65")]
        Item65,
        [System.Xml.Serialization.XmlEnumAttribute("66")]
        Item66,
        [System.Xml.Serialization.XmlEnumAttribute("67")]
        Item67,
        [System.Xml.Serialization.XmlEnumAttribute("70")]
        Item70,
        [System.Xml.Serialization.XmlEnumAttribute("71")]
        Item71,
        [System.Xml.Serialization.XmlEnumAttribute("72")]
        Item72,
        [System.Xml.Serialization.XmlEnumAttribute("73")]
        Item73,
        [System.Xml.Serialization.XmlEnumAttribute("74")]
        Item74,
        [System.Xml.Serialization.XmlEnumAttribute("75")]
        Item75,
        [System.Xml.Serialization.XmlEnumAttribute("98")]
        Item98,
        [System.Xml.Serialization.XmlEnumAttribute("99")]
        Item99,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoCOFINSST {
        [System.Xml.Serialization.XmlElementAttribute("pCOFINS", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("qBCProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vAliqProd", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vBC", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
        public string[] Items { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemsChoiceType4[] ItemsElementName { get; set; }
        public string vCOFINS { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum ItemsChoiceType4 {
        pCOFINS,
        qBCProd,
        vAliqProd,
        vBC,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoICMSUFDest {
        public string vBCUFDest { get; set; }
        public string pFCPUFDest { get; set; }
        public string pICMSUFDest { get; set; }
        public TNFeInfNFeDetImpostoICMSUFDestPICMSInter pICMSInter { get; set; }
        public string pICMSInterPart { get; set; }
        public string vFCPUFDest { get; set; }
        public string vICMSUFDest { get; set; }
        public string vICMSUFRemet { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeDetImpostoICMSUFDestPICMSInter {
        [System.Xml.Serialization.XmlEnumAttribute("4.00")]
        Item400,
        [System.Xml.Serialization.XmlEnumAttribute("7.00")]
        Item700,
        [System.Xml.Serialization.XmlEnumAttribute("12.00")]
        Item1200,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoDevol {
        public string pDevol { get; set; }
        public TNFeInfNFeDetImpostoDevolIPI IPI { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeDetImpostoDevolIPI {
        public string vIPIDevol { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeTotal {
        public TNFeInfNFeTotalICMSTot ICMSTot { get; set; }
        public TNFeInfNFeTotalISSQNtot ISSQNtot { get; set; }
        public TNFeInfNFeTotalRetTrib retTrib { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeTotalICMSTot {
        public string vBC { get; set; }
        public string vICMS { get; set; }
        public string vICMSDeson { get; set; }
        public string vFCPUFDest { get; set; }
        public string vICMSUFDest { get; set; }
        public string vICMSUFRemet { get; set; }
        public string vBCST { get; set; }
        public string vST { get; set; }
        public string vProd { get; set; }
        public string vFrete { get; set; }
        public string vSeg { get; set; }
        public string vDesc { get; set; }
        public string vII { get; set; }
        public string vIPI { get; set; }
        public string vPIS { get; set; }
        public string vCOFINS { get; set; }
        public string vOutro { get; set; }
        public string vNF { get; set; }
        public string vTotTrib { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeTotalISSQNtot {
        public string vServ { get; set; }
        public string vBC { get; set; }
        public string vISS { get; set; }
        public string vPIS { get; set; }
        public string vCOFINS { get; set; }
        public string dCompet { get; set; }
        public string vDeducao { get; set; }
        public string vOutro { get; set; }
        public string vDescIncond { get; set; }
        public string vDescCond { get; set; }
        public string vISSRet { get; set; }
        public TNFeInfNFeTotalISSQNtotCRegTrib cRegTrib { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool cRegTribSpecified { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeTotalISSQNtotCRegTrib {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
        [System.Xml.Serialization.XmlEnumAttribute("6")]
        Item6,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeTotalRetTrib {
        public string vRetPIS { get; set; }
        public string vRetCOFINS { get; set; }
        public string vRetCSLL { get; set; }
        public string vBCIRRF { get; set; }
        public string vIRRF { get; set; }
        public string vBCRetPrev { get; set; }
        public string vRetPrev { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeTransp {
        public TNFeInfNFeTranspModFrete modFrete { get; set; }
        public TNFeInfNFeTranspTransporta transporta { get; set; }
        public TNFeInfNFeTranspRetTransp retTransp { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("balsa", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("reboque", typeof(TVeiculo))]
        [System.Xml.Serialization.XmlElementAttribute("vagao", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("veicTransp", typeof(TVeiculo))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")]
        public object[] Items { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemsChoiceType5[] ItemsElementName { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("vol")]
        public TNFeInfNFeTranspVol[] vol { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum ItemsChoiceType5 {
        balsa,
        reboque,
        vagao,
        veicTransp,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeTranspModFrete {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("9")]
        Item9,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeTranspTransporta {
        [System.Xml.Serialization.XmlElementAttribute("CNPJ", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("CPF", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public string Item { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType6 ItemElementName { get; set; }
        public string xNome { get; set; }
        public string IE { get; set; }
        public string xEnder { get; set; }
        public string xMun { get; set; }
        public TUf UF { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool UFSpecified { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum ItemChoiceType6 {
        CNPJ,
        CPF,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeTranspRetTransp {
        public string vServ { get; set; }
        public string vBCRet { get; set; }
        public string pICMSRet { get; set; }
        public string vICMSRet { get; set; }
        public string CFOP { get; set; }
        public string cMunFG { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TVeiculo {
        public string placa { get; set; }
        public TUf UF { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool UFSpecified { get; set; }
        public string RNTC { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeTranspVol {
        public string qVol { get; set; }
        public string esp { get; set; }
        public string marca { get; set; }
        public string nVol { get; set; }
        public string pesoL { get; set; }
        public string pesoB { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("lacres")]
        public TNFeInfNFeTranspVolLacres[] lacres { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeTranspVolLacres {
        public string nLacre { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeCobr {
        public TNFeInfNFeCobrFat fat { get; set; }
        [System.Xml.Serialization.XmlElementAttribute("dup")]
        public TNFeInfNFeCobrDup[] dup { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeCobrFat {
        public string nFat { get; set; }
        public string vOrig { get; set; }
        public string vDesc { get; set; }
        public string vLiq { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeCobrDup {
        public string nDup { get; set; }
        public string dVenc { get; set; }
        public string vDup { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFePag {
        public TNFeInfNFePagTPag tPag { get; set; }
        public string vPag { get; set; }
        public TNFeInfNFePagCard card { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFePagTPag {
        [System.Xml.Serialization.XmlEnumAttribute("01")]
        Item01,
        [System.Xml.Serialization.XmlEnumAttribute("02")]
        Item02,
        [System.Xml.Serialization.XmlEnumAttribute("03")]
        Item03,
        [System.Xml.Serialization.XmlEnumAttribute("04")]
        Item04,
        [System.Xml.Serialization.XmlEnumAttribute("05")]
        Item05,
        [System.Xml.Serialization.XmlEnumAttribute("10")]
        Item10,
        [System.Xml.Serialization.XmlEnumAttribute("11")]
        Item11,
        [System.Xml.Serialization.XmlEnumAttribute("12")]
        Item12,
        [System.Xml.Serialization.XmlEnumAttribute("13")]
        Item13,
        [System.Xml.Serialization.XmlEnumAttribute("15")]
        Item15,
        [System.Xml.Serialization.XmlEnumAttribute("90")]
        Item90,
        [System.Xml.Serialization.XmlEnumAttribute("99")]
        Item99,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFePagCard {
        public TNFeInfNFePagCardTpIntegra tpIntegra { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool tpIntegraSpecified { get; set; }
        public string CNPJ { get; set; }
        public TNFeInfNFePagCardTBand tBand { get; set; }
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool tBandSpecified { get; set; }
        public string cAut { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFePagCardTpIntegra {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFePagCardTBand {
        [System.Xml.Serialization.XmlEnumAttribute("01")]
        Item01,
        [System.Xml.Serialization.XmlEnumAttribute("02")]
        Item02,
        [System.Xml.Serialization.XmlEnumAttribute("03")]
        Item03,
        [System.Xml.Serialization.XmlEnumAttribute("04")]
        Item04,
        [System.Xml.Serialization.XmlEnumAttribute("05")]
        Item05,
        [System.Xml.Serialization.XmlEnumAttribute("06")]
        Item06,
        [System.Xml.Serialization.XmlEnumAttribute("07")]
        Item07,
        [System.Xml.Serialization.XmlEnumAttribute("08")]
        Item08,
        [System.Xml.Serialization.XmlEnumAttribute("09")]
        Item09,
        [System.Xml.Serialization.XmlEnumAttribute("99")]
        Item99,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeInfAdic {
        public string infAdFisco { get; set; }
        public string infCpl { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public partial class TNFeInfNFeExporta {
        public TUfEmi UFSaidaPais { get; set; }
        public string xLocExporta { get; set; }
        public string xLocDespacho { get; set; }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TAmb {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TCodUfIBGE {
        [System.Xml.Serialization.XmlEnumAttribute("11")]
        Item11,
        [System.Xml.Serialization.XmlEnumAttribute("12")]
        Item12,
        [System.Xml.Serialization.XmlEnumAttribute("13")]
        Item13,
        [System.Xml.Serialization.XmlEnumAttribute("14")]
        Item14,
        [System.Xml.Serialization.XmlEnumAttribute("15")]
        Item15,
        [System.Xml.Serialization.XmlEnumAttribute("16")]
        Item16,
        [System.Xml.Serialization.XmlEnumAttribute("17")]
        Item17,
        [System.Xml.Serialization.XmlEnumAttribute("21")]
        Item21,
        [System.Xml.Serialization.XmlEnumAttribute("22")]
        Item22,
        [System.Xml.Serialization.XmlEnumAttribute("23")]
        Item23,
        [System.Xml.Serialization.XmlEnumAttribute("24")]
        Item24,
        [System.Xml.Serialization.XmlEnumAttribute("25")]
        Item25,
        [System.Xml.Serialization.XmlEnumAttribute("26")]
        Item26,
        [System.Xml.Serialization.XmlEnumAttribute("27")]
        Item27,
        [System.Xml.Serialization.XmlEnumAttribute("28")]
        Item28,
        [System.Xml.Serialization.XmlEnumAttribute("29")]
        Item29,
        [System.Xml.Serialization.XmlEnumAttribute("31")]
        Item31,
        [System.Xml.Serialization.XmlEnumAttribute("32")]
        Item32,
        [System.Xml.Serialization.XmlEnumAttribute("33")]
        Item33,
        [System.Xml.Serialization.XmlEnumAttribute("35")]
        Item35,
        [System.Xml.Serialization.XmlEnumAttribute("41")]
        Item41,
        [System.Xml.Serialization.XmlEnumAttribute("42")]
        Item42,
        [System.Xml.Serialization.XmlEnumAttribute("43")]
        Item43,
        [System.Xml.Serialization.XmlEnumAttribute("50")]
        Item50,
        [System.Xml.Serialization.XmlEnumAttribute("51")]
        Item51,
        [System.Xml.Serialization.XmlEnumAttribute("52")]
        Item52,
        [System.Xml.Serialization.XmlEnumAttribute("53")]
        Item53,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TMod {
        [System.Xml.Serialization.XmlEnumAttribute("55")]
        Item55,
        [System.Xml.Serialization.XmlEnumAttribute("65")]
        Item65,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TUf {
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
        EX,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TUfEmi {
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

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TFinNFe {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TProcEmi {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeIdeTpNF {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeIdeIdDest {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeIdeTpImp {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeIdeTpEmis {
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
        [System.Xml.Serialization.XmlEnumAttribute("6")]
        Item6,
        [System.Xml.Serialization.XmlEnumAttribute("7")]
        Item7,
        [System.Xml.Serialization.XmlEnumAttribute("9")]
        Item9,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeIdeIndFinal {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeIdeIndPres {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
        [System.Xml.Serialization.XmlEnumAttribute("3")]
        Item3,
        [System.Xml.Serialization.XmlEnumAttribute("4")]
        Item4,
        [System.Xml.Serialization.XmlEnumAttribute("5")]
        Item5,
        [System.Xml.Serialization.XmlEnumAttribute("9")]
        Item9,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TNFeInfNFeIdeIndPag {
        [System.Xml.Serialization.XmlEnumAttribute("0")]
        Item0,
        [System.Xml.Serialization.XmlEnumAttribute("1")]
        Item1,
        [System.Xml.Serialization.XmlEnumAttribute("2")]
        Item2,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum TCfop {
        [System.Xml.Serialization.XmlEnumAttribute("1101")]
        Item1101,
        [System.Xml.Serialization.XmlEnumAttribute("1102")]
        Item1102,
        [System.Xml.Serialization.XmlEnumAttribute("1111")]
        Item1111,
        [System.Xml.Serialization.XmlEnumAttribute("1113")]
        Item1113,
        [System.Xml.Serialization.XmlEnumAttribute("1116")]
        Item1116,
        [System.Xml.Serialization.XmlEnumAttribute("1117")]
        Item1117,
        [System.Xml.Serialization.XmlEnumAttribute("1118")]
        Item1118,
        [System.Xml.Serialization.XmlEnumAttribute("1120")]
        Item1120,
        [System.Xml.Serialization.XmlEnumAttribute("1121")]
        Item1121,
        [System.Xml.Serialization.XmlEnumAttribute("1122")]
        Item1122,
        [System.Xml.Serialization.XmlEnumAttribute("1124")]
        Item1124,
        [System.Xml.Serialization.XmlEnumAttribute("1125")]
        Item1125,
        [System.Xml.Serialization.XmlEnumAttribute("1126")]
        Item1126,
        [System.Xml.Serialization.XmlEnumAttribute("1128")]
        Item1128,
        [System.Xml.Serialization.XmlEnumAttribute("1151")]
        Item1151,
        [System.Xml.Serialization.XmlEnumAttribute("1152")]
        Item1152,
        [System.Xml.Serialization.XmlEnumAttribute("1153")]
        Item1153,
        [System.Xml.Serialization.XmlEnumAttribute("1154")]
        Item1154,
        [System.Xml.Serialization.XmlEnumAttribute("1201")]
        Item1201,
        [System.Xml.Serialization.XmlEnumAttribute("1202")]
        Item1202,
        [System.Xml.Serialization.XmlEnumAttribute("1203")]
        Item1203,
        [System.Xml.Serialization.XmlEnumAttribute("1204")]
        Item1204,
        [System.Xml.Serialization.XmlEnumAttribute("1403")]
        Item1403,
        [System.Xml.Serialization.XmlEnumAttribute("1405")]
        Item1405,
        [System.Xml.Serialization.XmlEnumAttribute("1410")]
        Item1410,
        [System.Xml.Serialization.XmlEnumAttribute("1411")]
        Item1411,
        [System.Xml.Serialization.XmlEnumAttribute("1414")]
        Item1414,
        [System.Xml.Serialization.XmlEnumAttribute("1415")]
        Item1415,
        [System.Xml.Serialization.XmlEnumAttribute("1551")]
        Item1551,
        [System.Xml.Serialization.XmlEnumAttribute("1556")]
        Item1556,
        [System.Xml.Serialization.XmlEnumAttribute("1651")]
        Item1651,
        [System.Xml.Serialization.XmlEnumAttribute("1652")]
        Item1652,
        [System.Xml.Serialization.XmlEnumAttribute("1653")]
        Item1653,
        [System.Xml.Serialization.XmlEnumAttribute("1658")]
        Item1658,
        [System.Xml.Serialization.XmlEnumAttribute("1659")]
        Item1659,
        [System.Xml.Serialization.XmlEnumAttribute("1660")]
        Item1660,
        [System.Xml.Serialization.XmlEnumAttribute("1661")]
        Item1661,
        [System.Xml.Serialization.XmlEnumAttribute("1662")]
        Item1662,
        [System.Xml.Serialization.XmlEnumAttribute("1910")]
        Item1910,
        [System.Xml.Serialization.XmlEnumAttribute("1911")]
        Item1911,
        [System.Xml.Serialization.XmlEnumAttribute("1912")]
        Item1912,
        [System.Xml.Serialization.XmlEnumAttribute("1913")]
        Item1913,
        [System.Xml.Serialization.XmlEnumAttribute("1914")]
        Item1914,
        [System.Xml.Serialization.XmlEnumAttribute("1915")]
        Item1915,
        [System.Xml.Serialization.XmlEnumAttribute("1916")]
        Item1916,
        [System.Xml.Serialization.XmlEnumAttribute("1920")]
        Item1920,
        [System.Xml.Serialization.XmlEnumAttribute("1921")]
        Item1921,
        [System.Xml.Serialization.XmlEnumAttribute("1949")]
        Item1949,
        [System.Xml.Serialization.XmlEnumAttribute("2101")]
        Item2101,
        [System.Xml.Serialization.XmlEnumAttribute("2102")]
        Item2102,
        [System.Xml.Serialization.XmlEnumAttribute("2201")]
        Item2201,
        [System.Xml.Serialization.XmlEnumAttribute("2202")]
        Item2202,
        [System.Xml.Serialization.XmlEnumAttribute("2403")]
        Item2403,
        [System.Xml.Serialization.XmlEnumAttribute("2405")]
        Item2405,
        [System.Xml.Serialization.XmlEnumAttribute("2410")]
        Item2410,
        [System.Xml.Serialization.XmlEnumAttribute("2411")]
        Item2411,
        [System.Xml.Serialization.XmlEnumAttribute("2551")]
        Item2551,
        [System.Xml.Serialization.XmlEnumAttribute("2556")]
        Item2556,
        [System.Xml.Serialization.XmlEnumAttribute("2910")]
        Item2910,
        [System.Xml.Serialization.XmlEnumAttribute("2911")]
        Item2911,
        [System.Xml.Serialization.XmlEnumAttribute("2912")]
        Item2912,
        [System.Xml.Serialization.XmlEnumAttribute("2913")]
        Item2913,
        [System.Xml.Serialization.XmlEnumAttribute("2914")]
        Item2914,
        [System.Xml.Serialization.XmlEnumAttribute("2915")]
        Item2915,
        [System.Xml.Serialization.XmlEnumAttribute("2916")]
        Item2916,
        [System.Xml.Serialization.XmlEnumAttribute("2949")]
        Item2949,
        [System.Xml.Serialization.XmlEnumAttribute("5101")]
        Item5101,
        [System.Xml.Serialization.XmlEnumAttribute("5102")]
        Item5102,
        [System.Xml.Serialization.XmlEnumAttribute("5103")]
        Item5103,
        [System.Xml.Serialization.XmlEnumAttribute("5104")]
        Item5104,
        [System.Xml.Serialization.XmlEnumAttribute("5105")]
        Item5105,
        [System.Xml.Serialization.XmlEnumAttribute("5106")]
        Item5106,
        [System.Xml.Serialization.XmlEnumAttribute("5109")]
        Item5109,
        [System.Xml.Serialization.XmlEnumAttribute("5110")]
        Item5110,
        [System.Xml.Serialization.XmlEnumAttribute("5111")]
        Item5111,
        [System.Xml.Serialization.XmlEnumAttribute("5112")]
        Item5112,
        [System.Xml.Serialization.XmlEnumAttribute("5113")]
        Item5113,
        [System.Xml.Serialization.XmlEnumAttribute("5114")]
        Item5114,
        [System.Xml.Serialization.XmlEnumAttribute("5115")]
        Item5115,
        [System.Xml.Serialization.XmlEnumAttribute("5116")]
        Item5116,
        [System.Xml.Serialization.XmlEnumAttribute("5117")]
        Item5117,
        [System.Xml.Serialization.XmlEnumAttribute("5118")]
        Item5118,
        [System.Xml.Serialization.XmlEnumAttribute("5119")]
        Item5119,
        [System.Xml.Serialization.XmlEnumAttribute("5120")]
        Item5120,
        [System.Xml.Serialization.XmlEnumAttribute("5122")]
        Item5122,
        [System.Xml.Serialization.XmlEnumAttribute("5123")]
        Item5123,
        [System.Xml.Serialization.XmlEnumAttribute("5124")]
        Item5124,
        [System.Xml.Serialization.XmlEnumAttribute("5125")]
        Item5125,
        [System.Xml.Serialization.XmlEnumAttribute("5151")]
        Item5151,
        [System.Xml.Serialization.XmlEnumAttribute("5152")]
        Item5152,
        [System.Xml.Serialization.XmlEnumAttribute("5153")]
        Item5153,
        [System.Xml.Serialization.XmlEnumAttribute("5155")]
        Item5155,
        [System.Xml.Serialization.XmlEnumAttribute("5156")]
        Item5156,
        [System.Xml.Serialization.XmlEnumAttribute("5201")]
        Item5201,
        [System.Xml.Serialization.XmlEnumAttribute("5202")]
        Item5202,
        [System.Xml.Serialization.XmlEnumAttribute("5208")]
        Item5208,
        [System.Xml.Serialization.XmlEnumAttribute("5209")]
        Item5209,
        [System.Xml.Serialization.XmlEnumAttribute("5210")]
        Item5210,
        [System.Xml.Serialization.XmlEnumAttribute("5401")]
        Item5401,
        [System.Xml.Serialization.XmlEnumAttribute("5402")]
        Item5402,
        [System.Xml.Serialization.XmlEnumAttribute("5403")]
        Item5403,
        [System.Xml.Serialization.XmlEnumAttribute("5405")]
        Item5405,
        [System.Xml.Serialization.XmlEnumAttribute("5408")]
        Item5408,
        [System.Xml.Serialization.XmlEnumAttribute("5409")]
        Item5409,
        [System.Xml.Serialization.XmlEnumAttribute("5410")]
        Item5410,
        [System.Xml.Serialization.XmlEnumAttribute("5411")]
        Item5411,
        [System.Xml.Serialization.XmlEnumAttribute("5412")]
        Item5412,
        [System.Xml.Serialization.XmlEnumAttribute("5413")]
        Item5413,
        [System.Xml.Serialization.XmlEnumAttribute("5414")]
        Item5414,
        [System.Xml.Serialization.XmlEnumAttribute("5415")]
        Item5415,
        [System.Xml.Serialization.XmlEnumAttribute("5451")]
        Item5451,
        [System.Xml.Serialization.XmlEnumAttribute("5501")]
        Item5501,
        [System.Xml.Serialization.XmlEnumAttribute("5502")]
        Item5502,
        [System.Xml.Serialization.XmlEnumAttribute("5503")]
        Item5503,
        [System.Xml.Serialization.XmlEnumAttribute("5551")]
        Item5551,
        [System.Xml.Serialization.XmlEnumAttribute("5552")]
        Item5552,
        [System.Xml.Serialization.XmlEnumAttribute("5553")]
        Item5553,
        [System.Xml.Serialization.XmlEnumAttribute("5554")]
        Item5554,
        [System.Xml.Serialization.XmlEnumAttribute("5555")]
        Item5555,
        [System.Xml.Serialization.XmlEnumAttribute("5556")]
        Item5556,
        [System.Xml.Serialization.XmlEnumAttribute("5557")]
        Item5557,
        [System.Xml.Serialization.XmlEnumAttribute("5601")]
        Item5601,
        [System.Xml.Serialization.XmlEnumAttribute("5602")]
        Item5602,
        [System.Xml.Serialization.XmlEnumAttribute("5603")]
        Item5603,
        [System.Xml.Serialization.XmlEnumAttribute("5605")]
        Item5605,
        [System.Xml.Serialization.XmlEnumAttribute("5606")]
        Item5606,
        [System.Xml.Serialization.XmlEnumAttribute("5651")]
        Item5651,
        [System.Xml.Serialization.XmlEnumAttribute("5652")]
        Item5652,
        [System.Xml.Serialization.XmlEnumAttribute("5653")]
        Item5653,
        [System.Xml.Serialization.XmlEnumAttribute("5654")]
        Item5654,
        [System.Xml.Serialization.XmlEnumAttribute("5655")]
        Item5655,
        [System.Xml.Serialization.XmlEnumAttribute("5656")]
        Item5656,
        [System.Xml.Serialization.XmlEnumAttribute("5657")]
        Item5657,
        [System.Xml.Serialization.XmlEnumAttribute("5658")]
        Item5658,
        [System.Xml.Serialization.XmlEnumAttribute("5659")]
        Item5659,
        [System.Xml.Serialization.XmlEnumAttribute("5660")]
        Item5660,
        [System.Xml.Serialization.XmlEnumAttribute("5661")]
        Item5661,
        [System.Xml.Serialization.XmlEnumAttribute("5662")]
        Item5662,
        [System.Xml.Serialization.XmlEnumAttribute("5663")]
        Item5663,
        [System.Xml.Serialization.XmlEnumAttribute("5664")]
        Item5664,
        [System.Xml.Serialization.XmlEnumAttribute("5665")]
        Item5665,
        [System.Xml.Serialization.XmlEnumAttribute("5666")]
        Item5666,
        [System.Xml.Serialization.XmlEnumAttribute("5667")]
        Item5667,
        [System.Xml.Serialization.XmlEnumAttribute("5901")]
        Item5901,
        [System.Xml.Serialization.XmlEnumAttribute("5902")]
        Item5902,
        [System.Xml.Serialization.XmlEnumAttribute("5903")]
        Item5903,
        [System.Xml.Serialization.XmlEnumAttribute("5904")]
        Item5904,
        [System.Xml.Serialization.XmlEnumAttribute("5905")]
        Item5905,
        [System.Xml.Serialization.XmlEnumAttribute("5906")]
        Item5906,
        [System.Xml.Serialization.XmlEnumAttribute("5907")]
        Item5907,
        [System.Xml.Serialization.XmlEnumAttribute("5908")]
        Item5908,
        [System.Xml.Serialization.XmlEnumAttribute("5909")]
        Item5909,
        [System.Xml.Serialization.XmlEnumAttribute("5910")]
        Item5910,
        [System.Xml.Serialization.XmlEnumAttribute("5911")]
        Item5911,
        [System.Xml.Serialization.XmlEnumAttribute("5912")]
        Item5912,
        [System.Xml.Serialization.XmlEnumAttribute("5913")]
        Item5913,
        [System.Xml.Serialization.XmlEnumAttribute("5914")]
        Item5914,
        [System.Xml.Serialization.XmlEnumAttribute("5915")]
        Item5915,
        [System.Xml.Serialization.XmlEnumAttribute("5916")]
        Item5916,
        [System.Xml.Serialization.XmlEnumAttribute("5917")]
        Item5917,
        [System.Xml.Serialization.XmlEnumAttribute("5918")]
        Item5918,
        [System.Xml.Serialization.XmlEnumAttribute("5919")]
        Item5919,
        [System.Xml.Serialization.XmlEnumAttribute("5920")]
        Item5920,
        [System.Xml.Serialization.XmlEnumAttribute("5921")]
        Item5921,
        [System.Xml.Serialization.XmlEnumAttribute("5922")]
        Item5922,
        [System.Xml.Serialization.XmlEnumAttribute("5923")]
        Item5923,
        [System.Xml.Serialization.XmlEnumAttribute("5924")]
        Item5924,
        [System.Xml.Serialization.XmlEnumAttribute("5925")]
        Item5925,
        [System.Xml.Serialization.XmlEnumAttribute("5926")]
        Item5926,
        [System.Xml.Serialization.XmlEnumAttribute("5927")]
        Item5927,
        [System.Xml.Serialization.XmlEnumAttribute("5928")]
        Item5928,
        [System.Xml.Serialization.XmlEnumAttribute("5929")]
        Item5929,
        [System.Xml.Serialization.XmlEnumAttribute("5931")]
        Item5931,
        [System.Xml.Serialization.XmlEnumAttribute("5932")]
        Item5932,
        [System.Xml.Serialization.XmlEnumAttribute("5933")]
        Item5933,
        [System.Xml.Serialization.XmlEnumAttribute("5934")]
        Item5934,
        [System.Xml.Serialization.XmlEnumAttribute("5949")]
        Item5949,
        [System.Xml.Serialization.XmlEnumAttribute("6101")]
        Item6101,
        [System.Xml.Serialization.XmlEnumAttribute("6102")]
        Item6102,
        [System.Xml.Serialization.XmlEnumAttribute("6103")]
        Item6103,
        [System.Xml.Serialization.XmlEnumAttribute("6104")]
        Item6104,
        [System.Xml.Serialization.XmlEnumAttribute("6105")]
        Item6105,
        [System.Xml.Serialization.XmlEnumAttribute("6106")]
        Item6106,
        [System.Xml.Serialization.XmlEnumAttribute("6107")]
        Item6107,
        [System.Xml.Serialization.XmlEnumAttribute("6108")]
        Item6108,
        [System.Xml.Serialization.XmlEnumAttribute("6109")]
        Item6109,
        [System.Xml.Serialization.XmlEnumAttribute("6110")]
        Item6110,
        [System.Xml.Serialization.XmlEnumAttribute("6111")]
        Item6111,
        [System.Xml.Serialization.XmlEnumAttribute("6112")]
        Item6112,
        [System.Xml.Serialization.XmlEnumAttribute("6113")]
        Item6113,
        [System.Xml.Serialization.XmlEnumAttribute("6114")]
        Item6114,
        [System.Xml.Serialization.XmlEnumAttribute("6115")]
        Item6115,
        [System.Xml.Serialization.XmlEnumAttribute("6116")]
        Item6116,
        [System.Xml.Serialization.XmlEnumAttribute("6117")]
        Item6117,
        [System.Xml.Serialization.XmlEnumAttribute("6118")]
        Item6118,
        [System.Xml.Serialization.XmlEnumAttribute("6119")]
        Item6119,
        [System.Xml.Serialization.XmlEnumAttribute("6120")]
        Item6120,
        [System.Xml.Serialization.XmlEnumAttribute("6122")]
        Item6122,
        [System.Xml.Serialization.XmlEnumAttribute("6123")]
        Item6123,
        [System.Xml.Serialization.XmlEnumAttribute("6124")]
        Item6124,
        [System.Xml.Serialization.XmlEnumAttribute("6125")]
        Item6125,
        [System.Xml.Serialization.XmlEnumAttribute("6151")]
        Item6151,
        [System.Xml.Serialization.XmlEnumAttribute("6152")]
        Item6152,
        [System.Xml.Serialization.XmlEnumAttribute("6153")]
        Item6153,
        [System.Xml.Serialization.XmlEnumAttribute("6155")]
        Item6155,
        [System.Xml.Serialization.XmlEnumAttribute("6156")]
        Item6156,
        [System.Xml.Serialization.XmlEnumAttribute("6201")]
        Item6201,
        [System.Xml.Serialization.XmlEnumAttribute("6202")]
        Item6202,
        [System.Xml.Serialization.XmlEnumAttribute("6208")]
        Item6208,
        [System.Xml.Serialization.XmlEnumAttribute("6209")]
        Item6209,
        [System.Xml.Serialization.XmlEnumAttribute("6210")]
        Item6210,
        [System.Xml.Serialization.XmlEnumAttribute("6401")]
        Item6401,
        [System.Xml.Serialization.XmlEnumAttribute("6402")]
        Item6402,
        [System.Xml.Serialization.XmlEnumAttribute("6403")]
        Item6403,
        [System.Xml.Serialization.XmlEnumAttribute("6404")]
        Item6404,
        [System.Xml.Serialization.XmlEnumAttribute("6408")]
        Item6408,
        [System.Xml.Serialization.XmlEnumAttribute("6409")]
        Item6409,
        [System.Xml.Serialization.XmlEnumAttribute("6410")]
        Item6410,
        [System.Xml.Serialization.XmlEnumAttribute("6411")]
        Item6411,
        [System.Xml.Serialization.XmlEnumAttribute("6412")]
        Item6412,
        [System.Xml.Serialization.XmlEnumAttribute("6413")]
        Item6413,
        [System.Xml.Serialization.XmlEnumAttribute("6414")]
        Item6414,
        [System.Xml.Serialization.XmlEnumAttribute("6415")]
        Item6415,
        [System.Xml.Serialization.XmlEnumAttribute("6501")]
        Item6501,
        [System.Xml.Serialization.XmlEnumAttribute("6502")]
        Item6502,
        [System.Xml.Serialization.XmlEnumAttribute("6503")]
        Item6503,
        [System.Xml.Serialization.XmlEnumAttribute("6551")]
        Item6551,
        [System.Xml.Serialization.XmlEnumAttribute("6552")]
        Item6552,
        [System.Xml.Serialization.XmlEnumAttribute("6553")]
        Item6553,
        [System.Xml.Serialization.XmlEnumAttribute("6554")]
        Item6554,
        [System.Xml.Serialization.XmlEnumAttribute("6555")]
        Item6555,
        [System.Xml.Serialization.XmlEnumAttribute("6556")]
        Item6556,
        [System.Xml.Serialization.XmlEnumAttribute("6557")]
        Item6557,
        [System.Xml.Serialization.XmlEnumAttribute("6603")]
        Item6603,
        [System.Xml.Serialization.XmlEnumAttribute("6651")]
        Item6651,
        [System.Xml.Serialization.XmlEnumAttribute("6652")]
        Item6652,
        [System.Xml.Serialization.XmlEnumAttribute("6653")]
        Item6653,
        [System.Xml.Serialization.XmlEnumAttribute("6654")]
        Item6654,
        [System.Xml.Serialization.XmlEnumAttribute("6655")]
        Item6655,
        [System.Xml.Serialization.XmlEnumAttribute("6656")]
        Item6656,
        [System.Xml.Serialization.XmlEnumAttribute("6657")]
        Item6657,
        [System.Xml.Serialization.XmlEnumAttribute("6658")]
        Item6658,
        [System.Xml.Serialization.XmlEnumAttribute("6659")]
        Item6659,
        [System.Xml.Serialization.XmlEnumAttribute("6660")]
        Item6660,
        [System.Xml.Serialization.XmlEnumAttribute("6661")]
        Item6661,
        [System.Xml.Serialization.XmlEnumAttribute("6662")]
        Item6662,
        [System.Xml.Serialization.XmlEnumAttribute("6663")]
        Item6663,
        [System.Xml.Serialization.XmlEnumAttribute("6664")]
        Item6664,
        [System.Xml.Serialization.XmlEnumAttribute("6665")]
        Item6665,
        [System.Xml.Serialization.XmlEnumAttribute("6666")]
        Item6666,
        [System.Xml.Serialization.XmlEnumAttribute("6667")]
        Item6667,
        [System.Xml.Serialization.XmlEnumAttribute("6901")]
        Item6901,
        [System.Xml.Serialization.XmlEnumAttribute("6902")]
        Item6902,
        [System.Xml.Serialization.XmlEnumAttribute("6903")]
        Item6903,
        [System.Xml.Serialization.XmlEnumAttribute("6904")]
        Item6904,
        [System.Xml.Serialization.XmlEnumAttribute("6905")]
        Item6905,
        [System.Xml.Serialization.XmlEnumAttribute("6906")]
        Item6906,
        [System.Xml.Serialization.XmlEnumAttribute("6907")]
        Item6907,
        [System.Xml.Serialization.XmlEnumAttribute("6908")]
        Item6908,
        [System.Xml.Serialization.XmlEnumAttribute("6909")]
        Item6909,
        [System.Xml.Serialization.XmlEnumAttribute("6910")]
        Item6910,
        [System.Xml.Serialization.XmlEnumAttribute("6911")]
        Item6911,
        [System.Xml.Serialization.XmlEnumAttribute("6912")]
        Item6912,
        [System.Xml.Serialization.XmlEnumAttribute("6913")]
        Item6913,
        [System.Xml.Serialization.XmlEnumAttribute("6914")]
        Item6914,
        [System.Xml.Serialization.XmlEnumAttribute("6915")]
        Item6915,
        [System.Xml.Serialization.XmlEnumAttribute("6916")]
        Item6916,
        [System.Xml.Serialization.XmlEnumAttribute("6917")]
        Item6917,
        [System.Xml.Serialization.XmlEnumAttribute("6918")]
        Item6918,
        [System.Xml.Serialization.XmlEnumAttribute("6919")]
        Item6919,
        [System.Xml.Serialization.XmlEnumAttribute("6920")]
        Item6920,
        [System.Xml.Serialization.XmlEnumAttribute("6921")]
        Item6921,
        [System.Xml.Serialization.XmlEnumAttribute("6922")]
        Item6922,
        [System.Xml.Serialization.XmlEnumAttribute("6923")]
        Item6923,
        [System.Xml.Serialization.XmlEnumAttribute("6924")]
        Item6924,
        [System.Xml.Serialization.XmlEnumAttribute("6925")]
        Item6925,
        [System.Xml.Serialization.XmlEnumAttribute("6929")]
        Item6929,
        [System.Xml.Serialization.XmlEnumAttribute("6931")]
        Item6931,
        [System.Xml.Serialization.XmlEnumAttribute("6932")]
        Item6932,
        [System.Xml.Serialization.XmlEnumAttribute("6933")]
        Item6933,
        [System.Xml.Serialization.XmlEnumAttribute("6934")]
        Item6934,
        [System.Xml.Serialization.XmlEnumAttribute("6949")]
        Item6949,
        [System.Xml.Serialization.XmlEnumAttribute("7101")]
        Item7101,
        [System.Xml.Serialization.XmlEnumAttribute("7102")]
        Item7102,
        [System.Xml.Serialization.XmlEnumAttribute("7105")]
        Item7105,
        [System.Xml.Serialization.XmlEnumAttribute("7106")]
        Item7106,
        [System.Xml.Serialization.XmlEnumAttribute("7127")]
        Item7127,
        [System.Xml.Serialization.XmlEnumAttribute("7201")]
        Item7201,
        [System.Xml.Serialization.XmlEnumAttribute("7202")]
        Item7202,
        [System.Xml.Serialization.XmlEnumAttribute("7206")]
        Item7206,
        [System.Xml.Serialization.XmlEnumAttribute("7207")]
        Item7207,
        [System.Xml.Serialization.XmlEnumAttribute("7210")]
        Item7210,
        [System.Xml.Serialization.XmlEnumAttribute("7211")]
        Item7211,
        [System.Xml.Serialization.XmlEnumAttribute("7251")]
        Item7251,
        [System.Xml.Serialization.XmlEnumAttribute("7501")]
        Item7501,
        [System.Xml.Serialization.XmlEnumAttribute("7551")]
        Item7551,
        [System.Xml.Serialization.XmlEnumAttribute("7553")]
        Item7553,
        [System.Xml.Serialization.XmlEnumAttribute("7556")]
        Item7556,
        [System.Xml.Serialization.XmlEnumAttribute("7651")]
        Item7651,
        [System.Xml.Serialization.XmlEnumAttribute("7654")]
        Item7654,
        [System.Xml.Serialization.XmlEnumAttribute("7667")]
        Item7667,
        [System.Xml.Serialization.XmlEnumAttribute("7930")]
        Item7930,
        [System.Xml.Serialization.XmlEnumAttribute("7949")]
        Item7949,
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.6.1055.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.portalfiscal.inf.br/nfe")]
    public enum Tpais {
        [System.Xml.Serialization.XmlEnumAttribute("0132")]
        Item0132,
        [System.Xml.Serialization.XmlEnumAttribute("0175")]
        Item0175,
        [System.Xml.Serialization.XmlEnumAttribute("0230")]
        Item0230,
        [System.Xml.Serialization.XmlEnumAttribute("0370")]
        Item0370,
        [System.Xml.Serialization.XmlEnumAttribute("0434")]
        Item0434,
        [System.Xml.Serialization.XmlEnumAttribute("0493")]
        Item0493,
        [System.Xml.Serialization.XmlEnumAttribute("0590")]
        Item0590,
        [System.Xml.Serialization.XmlEnumAttribute("0639")]
        Item0639,
        [System.Xml.Serialization.XmlEnumAttribute("0850")]
        Item0850,
        [System.Xml.Serialization.XmlEnumAttribute("0876")]
        Item0876,
        [System.Xml.Serialization.XmlEnumAttribute("0973")]
        Item0973,
        [System.Xml.Serialization.XmlEnumAttribute("1058")]
        Item1058,
        [System.Xml.Serialization.XmlEnumAttribute("1490")]
        Item1490,
        [System.Xml.Serialization.XmlEnumAttribute("1589")]
        Item1589,
        [System.Xml.Serialization.XmlEnumAttribute("1600")]
        Item1600,
        [System.Xml.Serialization.XmlEnumAttribute("1694")]
        Item1694,
        [System.Xml.Serialization.XmlEnumAttribute("2321")]
        Item2321,
        [System.Xml.Serialization.XmlEnumAttribute("2399")]
        Item2399,
        [System.Xml.Serialization.XmlEnumAttribute("2453")]
        Item2453,
        [System.Xml.Serialization.XmlEnumAttribute("2496")]
        Item2496,
        [System.Xml.Serialization.XmlEnumAttribute("2674")]
        Item2674,
        [System.Xml.Serialization.XmlEnumAttribute("2758")]
        Item2758,
        [System.Xml.Serialization.XmlEnumAttribute("2791")]
        Item2791,
        [System.Xml.Serialization.XmlEnumAttribute("3514")]
        Item3514,
        [System.Xml.Serialization.XmlEnumAttribute("4936")]
        Item4936,
        [System.Xml.Serialization.XmlEnumAttribute("5860")]
        Item5860,
        [System.Xml.Serialization.XmlEnumAttribute("5894")]
        Item5894,
        [System.Xml.Serialization.XmlEnumAttribute("6076")]
        Item6076,
        [System.Xml.Serialization.XmlEnumAttribute("6289")]
        Item6289,
    }
}

