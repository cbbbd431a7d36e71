using System.Xml.Serialization;

#pragma warning disable 1591

namespace Jalritor.SCPC.ConsultaSCPC {
    using Jalritor.SCPC.ManutencaoSCPC;
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ActiveRecordBaseOfTipoCDL))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(TipoCDL))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ActiveRecordBaseOfCDL))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ActiveRecordLinqBaseOfCDL))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(CDL))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ActiveRecordBaseOfDispositivo))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(Dispositivo))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ActiveRecordBaseOfTipoDispositivo))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(TipoDispositivo))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ActiveRecordBaseOfTipoOperador))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(TipoOperador))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ActiveRecordBaseOfProjeto))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(Projeto))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ActiveRecordBaseOfUsuario))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ActiveRecordLinqBaseOfUsuario))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(Usuario))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ActiveRecordBaseOfRegistroFONAJE))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ActiveRecordLinqBaseOfRegistroFONAJE))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(RegistroFONAJE))]
    public abstract class ActiveRecordBase : ActiveRecordHooksBase {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(TipoCDL))]
    public abstract class ActiveRecordBaseOfTipoCDL : ActiveRecordBase {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class TipoCDL : ActiveRecordBaseOfTipoCDL {
        
        private int codigoField;
        
        private string descricaoField;
        
        private string descricaoExField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public int Codigo {
            get {
                return this.codigoField;
            }
            set {
                this.codigoField = value;
                this.RaisePropertyChanged("Codigo");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string Descricao {
            get {
                return this.descricaoField;
            }
            set {
                this.descricaoField = value;
                this.RaisePropertyChanged("Descricao");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string DescricaoEx {
            get {
                return this.descricaoExField;
            }
            set {
                this.descricaoExField = value;
                this.RaisePropertyChanged("DescricaoEx");
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ActiveRecordLinqBaseOfCDL))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(CDL))]
    public abstract class ActiveRecordBaseOfCDL : ActiveRecordBase {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(CDL))]
    public class ActiveRecordLinqBaseOfCDL : ActiveRecordBaseOfCDL {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class CDL : ActiveRecordLinqBaseOfCDL {
        
        private Usuario usuarioField;
        
        private string descricaoField;
        
        private string filtroExField;
        
        private string codigoField;
        
        private TipoCDL tipoCDLField;
        
        private System.DateTime dataCadastroField;
        
        private string enderecoField;
        
        private string numeroField;
        
        private string complementoField;
        
        private System.Nullable<int> cepField;
        
        private string cidadeField;
        
        private string bairroField;
        
        private string estadoField;
        
        private System.Nullable<long> prefixoTelefoneField;
        
        private System.Nullable<long> telefoneField;
        
        private string caixaPostalField;
        
        private string responsavelField;
        
        private string funcaoResponsavelField;
        
        private System.Nullable<long> cnpjField;
        
        private string situacaoField;
        
        private string informatizadaField;
        
        private string entidadeMantenedoraField;
        
        private string nomePresidenteField;
        
        private System.Nullable<System.DateTime> dataFinalGestaoPresidenteField;
        
        private System.Nullable<long> degrauField;
        
        private string emailField;
        
        private string provedorField;
        
        private string homePageField;
        
        private System.Nullable<int> novoDigitoField;
        
        private System.Nullable<int> digitoSigiloAtualField;
        
        private string velocidadeLinkField;
        
        private System.Nullable<int> tipoLinkField;
        
        private System.Nullable<int> tempoConsultaField;
        
        private System.Nullable<int> tempoLiberacaoConsultaField;
        
        private string desbloqueiaManutencaoField;
        
        private string impressoraChequesField;
        
        private System.Nullable<decimal> tempoAceiteDataAtrasoField;
        
        private System.Nullable<System.DateTime> dataUltimaGeracaoCartaField;
        
        private System.Nullable<System.DateTime> dataUltimaImpressaoCartaField;
        
        private System.Nullable<long> senhaField;
        
        private string codigoCDLLiderField;
        
        private string utilizaSPCNetField;
        
        private string tipoEmissaoCartaField;
        
        private System.Nullable<long> numeroLoteCartasSPCNetField;
        
        private System.Nullable<int> tipoGeracaoSPCNetField;
        
        private System.Nullable<int> codigoBaseOperadoraField;
        
        private System.Nullable<long> codigoEntidadeRenicField;
        
        private System.Nullable<long> codigoCidadeRenicField;
        
        private string tipoValidacaoCepField;
        
        private string calculaFaturamentoField;
        
        private System.Nullable<decimal> valorImpressaoExtratoField;
        
        private System.Nullable<decimal> valorImpressaoExtratoNacionalField;
        
        private string mensagemExtratoField;
        
        private string consultaCallCenterField;
        
        private string geraContasPagarIndividualField;
        
        private System.Nullable<long> codigoACSPField;
        
        private string senhaACSPField;
        
        private string probabilidadeSairRedeField;
        
        private string calculaFaturamentoAGVField;
        
        private string nomeSupervisorField;
        
        private string emailExecutivoField;
        
        private string emailPresidenteField;
        
        private System.Nullable<long> prefixoTelefoneExecutivoField;
        
        private System.Nullable<long> telefoneExecutivoField;
        
        private System.Nullable<long> prefixoTelefonePresidenteField;
        
        private System.Nullable<long> telefonePresidenteField;
        
        private System.Nullable<System.DateTime> dataVencContrParcField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public Usuario Usuario {
            get {
                return this.usuarioField;
            }
            set {
                this.usuarioField = value;
                this.RaisePropertyChanged("Usuario");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string Descricao {
            get {
                return this.descricaoField;
            }
            set {
                this.descricaoField = value;
                this.RaisePropertyChanged("Descricao");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string FiltroEx {
            get {
                return this.filtroExField;
            }
            set {
                this.filtroExField = value;
                this.RaisePropertyChanged("FiltroEx");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public string Codigo {
            get {
                return this.codigoField;
            }
            set {
                this.codigoField = value;
                this.RaisePropertyChanged("Codigo");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public TipoCDL TipoCDL {
            get {
                return this.tipoCDLField;
            }
            set {
                this.tipoCDLField = value;
                this.RaisePropertyChanged("TipoCDL");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public System.DateTime DataCadastro {
            get {
                return this.dataCadastroField;
            }
            set {
                this.dataCadastroField = value;
                this.RaisePropertyChanged("DataCadastro");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public string Endereco {
            get {
                return this.enderecoField;
            }
            set {
                this.enderecoField = value;
                this.RaisePropertyChanged("Endereco");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public string Numero {
            get {
                return this.numeroField;
            }
            set {
                this.numeroField = value;
                this.RaisePropertyChanged("Numero");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public string Complemento {
            get {
                return this.complementoField;
            }
            set {
                this.complementoField = value;
                this.RaisePropertyChanged("Complemento");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=9)]
        public System.Nullable<int> Cep {
            get {
                return this.cepField;
            }
            set {
                this.cepField = value;
                this.RaisePropertyChanged("Cep");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=10)]
        public string Cidade {
            get {
                return this.cidadeField;
            }
            set {
                this.cidadeField = value;
                this.RaisePropertyChanged("Cidade");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=11)]
        public string Bairro {
            get {
                return this.bairroField;
            }
            set {
                this.bairroField = value;
                this.RaisePropertyChanged("Bairro");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=12)]
        public string Estado {
            get {
                return this.estadoField;
            }
            set {
                this.estadoField = value;
                this.RaisePropertyChanged("Estado");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=13)]
        public System.Nullable<long> PrefixoTelefone {
            get {
                return this.prefixoTelefoneField;
            }
            set {
                this.prefixoTelefoneField = value;
                this.RaisePropertyChanged("PrefixoTelefone");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=14)]
        public System.Nullable<long> Telefone {
            get {
                return this.telefoneField;
            }
            set {
                this.telefoneField = value;
                this.RaisePropertyChanged("Telefone");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=15)]
        public string CaixaPostal {
            get {
                return this.caixaPostalField;
            }
            set {
                this.caixaPostalField = value;
                this.RaisePropertyChanged("CaixaPostal");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=16)]
        public string Responsavel {
            get {
                return this.responsavelField;
            }
            set {
                this.responsavelField = value;
                this.RaisePropertyChanged("Responsavel");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=17)]
        public string FuncaoResponsavel {
            get {
                return this.funcaoResponsavelField;
            }
            set {
                this.funcaoResponsavelField = value;
                this.RaisePropertyChanged("FuncaoResponsavel");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=18)]
        public System.Nullable<long> Cnpj {
            get {
                return this.cnpjField;
            }
            set {
                this.cnpjField = value;
                this.RaisePropertyChanged("Cnpj");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=19)]
        public string Situacao {
            get {
                return this.situacaoField;
            }
            set {
                this.situacaoField = value;
                this.RaisePropertyChanged("Situacao");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=20)]
        public string Informatizada {
            get {
                return this.informatizadaField;
            }
            set {
                this.informatizadaField = value;
                this.RaisePropertyChanged("Informatizada");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=21)]
        public string EntidadeMantenedora {
            get {
                return this.entidadeMantenedoraField;
            }
            set {
                this.entidadeMantenedoraField = value;
                this.RaisePropertyChanged("EntidadeMantenedora");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=22)]
        public string NomePresidente {
            get {
                return this.nomePresidenteField;
            }
            set {
                this.nomePresidenteField = value;
                this.RaisePropertyChanged("NomePresidente");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=23)]
        public System.Nullable<System.DateTime> DataFinalGestaoPresidente {
            get {
                return this.dataFinalGestaoPresidenteField;
            }
            set {
                this.dataFinalGestaoPresidenteField = value;
                this.RaisePropertyChanged("DataFinalGestaoPresidente");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=24)]
        public System.Nullable<long> Degrau {
            get {
                return this.degrauField;
            }
            set {
                this.degrauField = value;
                this.RaisePropertyChanged("Degrau");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=25)]
        public string Email {
            get {
                return this.emailField;
            }
            set {
                this.emailField = value;
                this.RaisePropertyChanged("Email");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=26)]
        public string Provedor {
            get {
                return this.provedorField;
            }
            set {
                this.provedorField = value;
                this.RaisePropertyChanged("Provedor");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=27)]
        public string HomePage {
            get {
                return this.homePageField;
            }
            set {
                this.homePageField = value;
                this.RaisePropertyChanged("HomePage");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=28)]
        public System.Nullable<int> NovoDigito {
            get {
                return this.novoDigitoField;
            }
            set {
                this.novoDigitoField = value;
                this.RaisePropertyChanged("NovoDigito");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=29)]
        public System.Nullable<int> DigitoSigiloAtual {
            get {
                return this.digitoSigiloAtualField;
            }
            set {
                this.digitoSigiloAtualField = value;
                this.RaisePropertyChanged("DigitoSigiloAtual");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=30)]
        public string VelocidadeLink {
            get {
                return this.velocidadeLinkField;
            }
            set {
                this.velocidadeLinkField = value;
                this.RaisePropertyChanged("VelocidadeLink");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=31)]
        public System.Nullable<int> TipoLink {
            get {
                return this.tipoLinkField;
            }
            set {
                this.tipoLinkField = value;
                this.RaisePropertyChanged("TipoLink");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=32)]
        public System.Nullable<int> TempoConsulta {
            get {
                return this.tempoConsultaField;
            }
            set {
                this.tempoConsultaField = value;
                this.RaisePropertyChanged("TempoConsulta");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=33)]
        public System.Nullable<int> TempoLiberacaoConsulta {
            get {
                return this.tempoLiberacaoConsultaField;
            }
            set {
                this.tempoLiberacaoConsultaField = value;
                this.RaisePropertyChanged("TempoLiberacaoConsulta");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=34)]
        public string DesbloqueiaManutencao {
            get {
                return this.desbloqueiaManutencaoField;
            }
            set {
                this.desbloqueiaManutencaoField = value;
                this.RaisePropertyChanged("DesbloqueiaManutencao");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=35)]
        public string ImpressoraCheques {
            get {
                return this.impressoraChequesField;
            }
            set {
                this.impressoraChequesField = value;
                this.RaisePropertyChanged("ImpressoraCheques");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=36)]
        public System.Nullable<decimal> TempoAceiteDataAtraso {
            get {
                return this.tempoAceiteDataAtrasoField;
            }
            set {
                this.tempoAceiteDataAtrasoField = value;
                this.RaisePropertyChanged("TempoAceiteDataAtraso");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=37)]
        public System.Nullable<System.DateTime> DataUltimaGeracaoCarta {
            get {
                return this.dataUltimaGeracaoCartaField;
            }
            set {
                this.dataUltimaGeracaoCartaField = value;
                this.RaisePropertyChanged("DataUltimaGeracaoCarta");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=38)]
        public System.Nullable<System.DateTime> DataUltimaImpressaoCarta {
            get {
                return this.dataUltimaImpressaoCartaField;
            }
            set {
                this.dataUltimaImpressaoCartaField = value;
                this.RaisePropertyChanged("DataUltimaImpressaoCarta");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=39)]
        public System.Nullable<long> Senha {
            get {
                return this.senhaField;
            }
            set {
                this.senhaField = value;
                this.RaisePropertyChanged("Senha");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=40)]
        public string CodigoCDLLider {
            get {
                return this.codigoCDLLiderField;
            }
            set {
                this.codigoCDLLiderField = value;
                this.RaisePropertyChanged("CodigoCDLLider");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=41)]
        public string UtilizaSPCNet {
            get {
                return this.utilizaSPCNetField;
            }
            set {
                this.utilizaSPCNetField = value;
                this.RaisePropertyChanged("UtilizaSPCNet");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=42)]
        public string TipoEmissaoCarta {
            get {
                return this.tipoEmissaoCartaField;
            }
            set {
                this.tipoEmissaoCartaField = value;
                this.RaisePropertyChanged("TipoEmissaoCarta");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=43)]
        public System.Nullable<long> NumeroLoteCartasSPCNet {
            get {
                return this.numeroLoteCartasSPCNetField;
            }
            set {
                this.numeroLoteCartasSPCNetField = value;
                this.RaisePropertyChanged("NumeroLoteCartasSPCNet");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=44)]
        public System.Nullable<int> TipoGeracaoSPCNet {
            get {
                return this.tipoGeracaoSPCNetField;
            }
            set {
                this.tipoGeracaoSPCNetField = value;
                this.RaisePropertyChanged("TipoGeracaoSPCNet");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=45)]
        public System.Nullable<int> CodigoBaseOperadora {
            get {
                return this.codigoBaseOperadoraField;
            }
            set {
                this.codigoBaseOperadoraField = value;
                this.RaisePropertyChanged("CodigoBaseOperadora");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=46)]
        public System.Nullable<long> CodigoEntidadeRenic {
            get {
                return this.codigoEntidadeRenicField;
            }
            set {
                this.codigoEntidadeRenicField = value;
                this.RaisePropertyChanged("CodigoEntidadeRenic");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=47)]
        public System.Nullable<long> CodigoCidadeRenic {
            get {
                return this.codigoCidadeRenicField;
            }
            set {
                this.codigoCidadeRenicField = value;
                this.RaisePropertyChanged("CodigoCidadeRenic");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=48)]
        public string TipoValidacaoCep {
            get {
                return this.tipoValidacaoCepField;
            }
            set {
                this.tipoValidacaoCepField = value;
                this.RaisePropertyChanged("TipoValidacaoCep");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=49)]
        public string CalculaFaturamento {
            get {
                return this.calculaFaturamentoField;
            }
            set {
                this.calculaFaturamentoField = value;
                this.RaisePropertyChanged("CalculaFaturamento");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=50)]
        public System.Nullable<decimal> ValorImpressaoExtrato {
            get {
                return this.valorImpressaoExtratoField;
            }
            set {
                this.valorImpressaoExtratoField = value;
                this.RaisePropertyChanged("ValorImpressaoExtrato");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=51)]
        public System.Nullable<decimal> ValorImpressaoExtratoNacional {
            get {
                return this.valorImpressaoExtratoNacionalField;
            }
            set {
                this.valorImpressaoExtratoNacionalField = value;
                this.RaisePropertyChanged("ValorImpressaoExtratoNacional");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=52)]
        public string MensagemExtrato {
            get {
                return this.mensagemExtratoField;
            }
            set {
                this.mensagemExtratoField = value;
                this.RaisePropertyChanged("MensagemExtrato");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=53)]
        public string ConsultaCallCenter {
            get {
                return this.consultaCallCenterField;
            }
            set {
                this.consultaCallCenterField = value;
                this.RaisePropertyChanged("ConsultaCallCenter");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=54)]
        public string GeraContasPagarIndividual {
            get {
                return this.geraContasPagarIndividualField;
            }
            set {
                this.geraContasPagarIndividualField = value;
                this.RaisePropertyChanged("GeraContasPagarIndividual");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=55)]
        public System.Nullable<long> CodigoACSP {
            get {
                return this.codigoACSPField;
            }
            set {
                this.codigoACSPField = value;
                this.RaisePropertyChanged("CodigoACSP");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=56)]
        public string SenhaACSP {
            get {
                return this.senhaACSPField;
            }
            set {
                this.senhaACSPField = value;
                this.RaisePropertyChanged("SenhaACSP");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=57)]
        public string ProbabilidadeSairRede {
            get {
                return this.probabilidadeSairRedeField;
            }
            set {
                this.probabilidadeSairRedeField = value;
                this.RaisePropertyChanged("ProbabilidadeSairRede");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=58)]
        public string CalculaFaturamentoAGV {
            get {
                return this.calculaFaturamentoAGVField;
            }
            set {
                this.calculaFaturamentoAGVField = value;
                this.RaisePropertyChanged("CalculaFaturamentoAGV");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=59)]
        public string NomeSupervisor {
            get {
                return this.nomeSupervisorField;
            }
            set {
                this.nomeSupervisorField = value;
                this.RaisePropertyChanged("NomeSupervisor");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=60)]
        public string EmailExecutivo {
            get {
                return this.emailExecutivoField;
            }
            set {
                this.emailExecutivoField = value;
                this.RaisePropertyChanged("EmailExecutivo");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=61)]
        public string EmailPresidente {
            get {
                return this.emailPresidenteField;
            }
            set {
                this.emailPresidenteField = value;
                this.RaisePropertyChanged("EmailPresidente");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=62)]
        public System.Nullable<long> PrefixoTelefoneExecutivo {
            get {
                return this.prefixoTelefoneExecutivoField;
            }
            set {
                this.prefixoTelefoneExecutivoField = value;
                this.RaisePropertyChanged("PrefixoTelefoneExecutivo");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=63)]
        public System.Nullable<long> TelefoneExecutivo {
            get {
                return this.telefoneExecutivoField;
            }
            set {
                this.telefoneExecutivoField = value;
                this.RaisePropertyChanged("TelefoneExecutivo");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=64)]
        public System.Nullable<long> PrefixoTelefonePresidente {
            get {
                return this.prefixoTelefonePresidenteField;
            }
            set {
                this.prefixoTelefonePresidenteField = value;
                this.RaisePropertyChanged("PrefixoTelefonePresidente");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=65)]
        public System.Nullable<long> TelefonePresidente {
            get {
                return this.telefonePresidenteField;
            }
            set {
                this.telefonePresidenteField = value;
                this.RaisePropertyChanged("TelefonePresidente");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=66)]
        public System.Nullable<System.DateTime> DataVencContrParc {
            get {
                return this.dataVencContrParcField;
            }
            set {
                this.dataVencContrParcField = value;
                this.RaisePropertyChanged("DataVencContrParc");
            }
        }
    }
}

#pragma warning restore 1591
