namespace Jalritor.NFS_e.AmbienteNacional.Serializacao.NFSeNacional.cs
{

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public class TCInfNFSe {

        private string xLocEmiField;

        private string xLocPrestacaoField;

        private string nNFSeField;

        private string cLocIncidField;

        private string xLocIncidField;

        private string xTribNacField;

        private string xTribMunField;

        private string xNBSField;

        private string verAplicField;

        private TSAmbGeradorNFSe ambGerField;

        private TSTipoEmissao tpEmisField;

        private TSProcEmissao procEmiField;

        private TStat cStatField;

        private string dhProcField;

        private string nDFSeField;

        private TCEmitente emitField;

        private TCValoresNFSe valoresField;

        private TCDPS dPSField;

        private string idField;

        /// <remarks/>
        public string xLocEmi {
            get {
                return this.xLocEmiField;
            }
            set {
                this.xLocEmiField = value;
            }
        }
        /// <remarks/>
        public string xLocPrestacao {
            get {
                return this.xLocPrestacaoField;
            }
            set {
                this.xLocPrestacaoField = value;
            }
        }
        /// <remarks/>
        public string nNFSe {
            get {
                return this.nNFSeField;
            }
            set {
                this.nNFSeField = value;
            }
        }
        /// <remarks/>
        public string cLocIncid {
            get {
                return this.cLocIncidField;
            }
            set {
                this.cLocIncidField = value;
            }
        }
        /// <remarks/>
        public string xLocIncid {
            get {
                return this.xLocIncidField;
            }
            set {
                this.xLocIncidField = value;
            }
        }
        /// <remarks/>
        public string xTribNac {
            get {
                return this.xTribNacField;
            }
            set {
                this.xTribNacField = value;
            }
        }
        /// <remarks/>
        public string xTribMun {
            get {
                return this.xTribMunField;
            }
            set {
                this.xTribMunField = value;
            }
        }
        /// <remarks/>
        public string xNBS {
            get {
                return this.xNBSField;
            }
            set {
                this.xNBSField = value;
            }
        }
        /// <remarks/>
        public string verAplic {
            get {
                return this.verAplicField;
            }
            set {
                this.verAplicField = value;
            }
        }
        /// <remarks/>
        public TSAmbGeradorNFSe ambGer {
            get {
                return this.ambGerField;
            }
            set {
                this.ambGerField = value;
            }
        }
        /// <remarks/>
        public TSTipoEmissao tpEmis {
            get {
                return this.tpEmisField;
            }
            set {
                this.tpEmisField = value;
            }
        }
        /// <remarks/>
        public TSProcEmissao procEmi {
            get {
                return this.procEmiField;
            }
            set {
                this.procEmiField = value;
            }
        }
        /// <remarks/>
        public TStat cStat {
            get {
                return this.cStatField;
            }
            set {
                this.cStatField = value;
            }
        }
        /// <remarks/>
        public string dhProc {
            get {
                return this.dhProcField;
            }
            set {
                this.dhProcField = value;
            }
        }
        /// <remarks/>
        public string nDFSe {
            get {
                return this.nDFSeField;
            }
            set {
                this.nDFSeField = value;
            }
        }
        /// <remarks/>
        public TCEmitente emit {
            get {
                return this.emitField;
            }
            set {
                this.emitField = value;
            }
        }
        /// <remarks/>
        public TCValoresNFSe valores {
            get {
                return this.valoresField;
            }
            set {
                this.valoresField = value;
            }
        }
        /// <remarks/>
        public TCDPS DPS {
            get {
                return this.dPSField;
            }
            set {
                this.dPSField = value;
            }
        }
        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string Id {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public class TCTribTotal {

        private object itemField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("indTotTrib", typeof(TSTipoIndTotTrib))]
        [System.Xml.Serialization.XmlElementAttribute("pTotTrib", typeof(TCTribTotalPercent))]
        [System.Xml.Serialization.XmlElementAttribute("pTotTribSN", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("vTotTrib", typeof(TCTribTotalMonet))]
        public object Item {
            get {
                return this.itemField;
            }
            set {
                this.itemField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public class TCTribOutrosPisCofins {

        private TSTipoCST cSTField;

        private string vBCPisCofinsField;

        private string pAliqPisField;

        private string pAliqCofinsField;

        private string vPisField;

        private string vCofinsField;

        private TSTipoRetPISCofins tpRetPisCofinsField;

        private bool tpRetPisCofinsFieldSpecified;

        /// <remarks/>
        public TSTipoCST CST {
            get {
                return this.cSTField;
            }
            set {
                this.cSTField = value;
            }
        }
        /// <remarks/>
        public string vBCPisCofins {
            get {
                return this.vBCPisCofinsField;
            }
            set {
                this.vBCPisCofinsField = value;
            }
        }
        /// <remarks/>
        public string pAliqPis {
            get {
                return this.pAliqPisField;
            }
            set {
                this.pAliqPisField = value;
            }
        }
        /// <remarks/>
        public string pAliqCofins {
            get {
                return this.pAliqCofinsField;
            }
            set {
                this.pAliqCofinsField = value;
            }
        }
        /// <remarks/>
        public string vPis {
            get {
                return this.vPisField;
            }
            set {
                this.vPisField = value;
            }
        }
        /// <remarks/>
        public string vCofins {
            get {
                return this.vCofinsField;
            }
            set {
                this.vCofinsField = value;
            }
        }
        /// <remarks/>
        public TSTipoRetPISCofins tpRetPisCofins {
            get {
                return this.tpRetPisCofinsField;
            }
            set {
                this.tpRetPisCofinsField = value;
            }
        }
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool tpRetPisCofinsSpecified {
            get {
                return this.tpRetPisCofinsFieldSpecified;
            }
            set {
                this.tpRetPisCofinsFieldSpecified = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public class TCTribMunicipal {

        private TSTribISSQN tribISSQNField;

        private string cPaisResultField;

        private TCBeneficioMunicipal bmField;

        private TCExigSuspensa exigSuspField;

        private TSTipoImunidadeISSQN tpImunidadeField;

        private bool tpImunidadeFieldSpecified;

        private string pAliqField;

        private TSTipoRetISSQN tpRetISSQNField;

        /// <remarks/>
        public TSTribISSQN tribISSQN {
            get {
                return this.tribISSQNField;
            }
            set {
                this.tribISSQNField = value;
            }
        }
        /// <remarks/>
        public string cPaisResult {
            get {
                return this.cPaisResultField;
            }
            set {
                this.cPaisResultField = value;
            }
        }
        /// <remarks/>
        public TCBeneficioMunicipal BM {
            get {
                return this.bmField;
            }
            set {
                this.bmField = value;
            }
        }
        /// <remarks/>
        public TCExigSuspensa exigSusp {
            get {
                return this.exigSuspField;
            }
            set {
                this.exigSuspField = value;
            }
        }
        /// <remarks/>
        public TSTipoImunidadeISSQN tpImunidade {
            get {
                return this.tpImunidadeField;
            }
            set {
                this.tpImunidadeField = value;
            }
        }
        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool tpImunidadeSpecified {
            get {
                return this.tpImunidadeFieldSpecified;
            }
            set {
                this.tpImunidadeFieldSpecified = value;
            }
        }
        /// <remarks/>
        public string pAliq {
            get {
                return this.pAliqField;
            }
            set {
                this.pAliqField = value;
            }
        }
        /// <remarks/>
        public TSTipoRetISSQN tpRetISSQN {
            get {
                return this.tpRetISSQNField;
            }
            set {
                this.tpRetISSQNField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.sped.fazenda.gov.br/nfse")]
    public class TCDocDedRed {

        private object itemField;

        private ItemChoiceType4 itemElementNameField;

        private TSIdeDedRed tpDedRedField;

        private string xDescOutDedField;

        private System.DateTime dtEmiDocField;

        private string vDedutivelRedutivelField;

        private string vDeducaoReducaoField;

        private TCInfoPessoa fornecField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("NFNFS", typeof(TCDocNFNFS))]
        [System.Xml.Serialization.XmlElementAttribute("NFSeMun", typeof(TCDocOutNFSe))]
        [System.Xml.Serialization.XmlElementAttribute("chNFSe", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("chNFe", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("nDoc", typeof(string))]
        [System.Xml.Serialization.XmlElementAttribute("nDocFisc", typeof(string))]
        [System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")]
        public object Item {
            get {
                return this.itemField;
            }
            set {
                this.itemField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public ItemChoiceType4 ItemElementName {
            get {
                return this.itemElementNameField;
            }
            set {
                this.itemElementNameField = value;
            }
        }
        /// <remarks/>
        public TSIdeDedRed tpDedRed {
            get {
                return this.tpDedRedField;
            }
            set {
                this.tpDedRedField = value;
            }
        }
        /// <remarks/>
        public string xDescOutDed {
            get {
                return this.xDescOutDedField;
            }
            set {
                this.xDescOutDedField = value;
            }
        }
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType = "date")]
        public System.DateTime dtEmiDoc {
            get {
                return this.dtEmiDocField;
            }
            set {
                this.dtEmiDocField = value;
            }
        }
        /// <remarks/>
        public string vDedutivelRedutivel {
            get {
                return this.vDedutivelRedutivelField;
            }
            set {
                this.vDedutivelRedutivelField = value;
            }
        }
        /// <remarks/>
        public string vDeducaoReducao {
            get {
                return this.vDeducaoReducaoField;
            }
            set {
                this.vDeducaoReducaoField = value;
            }
        }
        /// <remarks/>
        public TCInfoPessoa fornec {
            get {
                return this.fornecField;
            }
            set {
                this.fornecField = value;
            }
        }
    }
}
