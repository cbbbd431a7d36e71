#pragma warning disable 1591

namespace Jalritor.NFS_e.Softplan_1_0.Serializacao {
    using System.Xml.Serialization;

    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false, ElementName="xmlProcessamentoNfpse")]
    public class XmlProcessamentoNfpse {
        
        private string bairroTomadorField;
        
        private decimal baseCalculoField;
        
        private decimal baseCalculoSubstituicaoField;
        
        private string cfpsField;
        
        private int codigoMunicipioTomadorField;
        
        private string codigoPostalTomadorField;
        
        private string complementoEnderecoTomadorField;
        
        private string dadosAdicionaisField;
        
        private string dataEmissaoField;
        
        private string emailTomadorField;
        
        private string identificacaoField;
        
        private string identificacaoTomadorField;
        
        private string inscricaoMunicipalTomadorField;
        
        private ItensServico itensServicoField;
        
        private string logradouroTomadorField;
        
        private string nomeMunicipioTomadorField;
        
        private string numeroAEDFField;
        
        private string numeroEnderecoTomadorField;
        
        private int paisTomadorField;        
        
        private string razaoSocialTomadorField;
        
        private long telefoneTomadorField;
        
        private string ufTomadorField;
        
        private decimal valorISSQNField;
        
        private decimal valorISSQNSubstituicaoField;
        
        private decimal valorTotalServicosField;
        
        private SignatureType signatureSignature;

        public string bairroTomador {
            get {
                return this.bairroTomadorField;
            }
            set {
                this.bairroTomadorField = value;
            }
        }
        
        public decimal baseCalculo {
            get {
                return this.baseCalculoField;
            }
            set {
                this.baseCalculoField = value;
            }
        }
        
        public decimal baseCalculoSubstituicao {
            get {
                return this.baseCalculoSubstituicaoField;
            }
            set {
                this.baseCalculoSubstituicaoField = value;
            }
        }
        
        public string cfps {
            get {
                return this.cfpsField;
            }
            set {
                this.cfpsField = value;
            }
        }
        
        public int codigoMunicipioTomador {
            get {
                return this.codigoMunicipioTomadorField;
            }
            set {
                this.codigoMunicipioTomadorField = value;
            }
        }
        
        public string codigoPostalTomador {
            get {
                return this.codigoPostalTomadorField;
            }
            set {
                this.codigoPostalTomadorField = value;
            }
        }
        
        public string complementoEnderecoTomador {
            get {
                return this.complementoEnderecoTomadorField;
            }
            set {
                this.complementoEnderecoTomadorField = value;
            }
        }
        
        public string dadosAdicionais {
            get {
                return this.dadosAdicionaisField;
            }
            set {
                this.dadosAdicionaisField = value;
            }
        }
        
        public string dataEmissao {
            get {
                return this.dataEmissaoField;
            }
            set {
                this.dataEmissaoField = value;
            }
        }
        
        public string emailTomador {
            get {
                return this.emailTomadorField;
            }
            set {
                this.emailTomadorField = value;
            }
        }
        
        public string identificacao {
            get {
                return this.identificacaoField;
            }
            set {
                this.identificacaoField = value;
            }
        }
        
        public string identificacaoTomador {
            get {
                return this.identificacaoTomadorField;
            }
            set {
                this.identificacaoTomadorField = value;
            }
        }
        
        public string inscricaoMunicipalTomador {
            get {
                return this.inscricaoMunicipalTomadorField;
            }
            set {
                this.inscricaoMunicipalTomadorField = value;
            }
        }
        
        public ItensServico itensServico {
            get {
                return this.itensServicoField;
            }
            set {
                this.itensServicoField = value;
            }
        }
        
        public string logradouroTomador {
            get {
                return this.logradouroTomadorField;
            }
            set {
                this.logradouroTomadorField = value;
            }
        }
        
        public string nomeMunicipioTomador {
            get {
                return this.nomeMunicipioTomadorField;
            }
            set {
                this.nomeMunicipioTomadorField = value;
            }
        }
        
        public string numeroAEDF {
            get {
                return this.numeroAEDFField;
            }
            set {
                this.numeroAEDFField = value;
            }
        }
        
        public string numeroEnderecoTomador {
            get {
                return this.numeroEnderecoTomadorField;
            }
            set {
                this.numeroEnderecoTomadorField = value;
            }
        }
        
        public int paisTomador {
            get {
                return this.paisTomadorField;
            }
            set {
                this.paisTomadorField = value;
            }
        }      
        
        public string razaoSocialTomador {
            get {
                return this.razaoSocialTomadorField;
            }
            set {
                this.razaoSocialTomadorField = value;
            }
        }
        
        public long telefoneTomador {
            get {
                return this.telefoneTomadorField;
            }
            set {
                this.telefoneTomadorField = value;
            }
        }
        
        public string ufTomador {
            get {
                return this.ufTomadorField;
            }
            set {
                this.ufTomadorField = value;
            }
        }
        
        public decimal valorISSQN {
            get {
                return this.valorISSQNField;
            }
            set {
                this.valorISSQNField = value;
            }
        }
        
        public decimal valorISSQNSubstituicao {
            get {
                return this.valorISSQNSubstituicaoField;
            }
            set {
                this.valorISSQNSubstituicaoField = value;
            }
        }
        
        public decimal valorTotalServicos {
            get {
                return this.valorTotalServicosField;
            }
            set {
                this.valorTotalServicosField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(ElementName="Signature", Namespace="http://www.w3.org/2000/09/xmldsig#")]
        public SignatureType signature {
            get => this.signatureSignature;
            set => this.signatureSignature = value;
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false, ElementName="xmlProcessamentoNfpse")]
    public class ItemServico {
        
        private decimal aliquotaField;

        private decimal baseCalculoField;
        
        private int cstField;
        
        private string descricaoServicoField;
        
        private int idCNAEField;
        
        private decimal quantidadeField;
        
        private decimal valorTotalField;
        
        private decimal valorUnitarioField;
        
        public decimal aliquota {
            get {
                return this.aliquotaField;
            }
            set {
                this.aliquotaField = value;
            }
        }
        
        public decimal baseCalculo {
            get {
                return this.baseCalculoField;
            }
            set {
                this.baseCalculoField = value;
            }
        }
        
        public int cst {
            get {
                return this.cstField;
            }
            set {
                this.cstField = value;
            }
        }
        
        public string descricaoServico {
            get {
                return this.descricaoServicoField;
            }
            set {
                this.descricaoServicoField = value;
            }
        }
        
        public int idCNAE {
            get {
                return this.idCNAEField;
            }
            set {
                this.idCNAEField = value;
            }
        }
        
        public decimal quantidade {
            get {
                return this.quantidadeField;
            }
            set {
                this.quantidadeField = value;
            }
        }
        
        public decimal valorTotal {
            get {
                return this.valorTotalField;
            }
            set {
                this.valorTotalField = value;
            }
        }
        
        public decimal valorUnitario {
            get {
                return this.valorUnitarioField;
            }
            set {
                this.valorUnitarioField = value;
            }
        }
    }
}

#pragma warning restore 1591
