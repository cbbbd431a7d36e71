namespace Jalritor.SCPC.ConsultaSCPC {
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class Usuario : ActiveRecordLinqBaseOfUsuario {
        
        private long codigoField;
        
        private System.DateTime dataCadastroField;
        
        private System.Nullable<System.DateTime> dataDesativacaoField;
        
        private System.Nullable<System.DateTime> dataUltimoAcessoField;
        
        private Status statusField;
        
        private Projeto projetoField;
        
        private string nomeField;
        
        private string userField;
        
        private TipoOperador tipoOperadorField;
        
        private TipoDispositivo tipoDispositivoField;
        
        private Dispositivo dispositivoField;
        
        private string senhaField;
        
        private System.Nullable<System.DateTime> dataUltimaTrocaSenhaField;
        
        private string periodoTrocaSenhaField;
        
        private long qtdePeriodosTrocaSenhaField;
        
        private string podeTrocarSenhaField;
        
        private string obrigatorioTrocarSenhaField;
        
        private string usuarioMasterField;
        
        private string agrupadorField;
        
        private System.Nullable<long> codigoUsuarioDonoField;
        
        private int codigoResponsavelField;
        
        private string descricaoExField;
        
        private string codigoCDLField;
        
        private string statusExField;
        
        private CDL[] cDLsField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public long Codigo {
            get {
                return this.codigoField;
            }
            set {
                this.codigoField = value;
                this.RaisePropertyChanged("Codigo");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public System.DateTime DataCadastro {
            get {
                return this.dataCadastroField;
            }
            set {
                this.dataCadastroField = value;
                this.RaisePropertyChanged("DataCadastro");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=2)]
        public System.Nullable<System.DateTime> DataDesativacao {
            get {
                return this.dataDesativacaoField;
            }
            set {
                this.dataDesativacaoField = value;
                this.RaisePropertyChanged("DataDesativacao");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=3)]
        public System.Nullable<System.DateTime> DataUltimoAcesso {
            get {
                return this.dataUltimoAcessoField;
            }
            set {
                this.dataUltimoAcessoField = value;
                this.RaisePropertyChanged("DataUltimoAcesso");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public Status Status {
            get {
                return this.statusField;
            }
            set {
                this.statusField = value;
                this.RaisePropertyChanged("Status");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public Projeto Projeto {
            get {
                return this.projetoField;
            }
            set {
                this.projetoField = value;
                this.RaisePropertyChanged("Projeto");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public string Nome {
            get {
                return this.nomeField;
            }
            set {
                this.nomeField = value;
                this.RaisePropertyChanged("Nome");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public string User {
            get {
                return this.userField;
            }
            set {
                this.userField = value;
                this.RaisePropertyChanged("User");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public TipoOperador TipoOperador {
            get {
                return this.tipoOperadorField;
            }
            set {
                this.tipoOperadorField = value;
                this.RaisePropertyChanged("TipoOperador");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=9)]
        public TipoDispositivo TipoDispositivo {
            get {
                return this.tipoDispositivoField;
            }
            set {
                this.tipoDispositivoField = value;
                this.RaisePropertyChanged("TipoDispositivo");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=10)]
        public Dispositivo Dispositivo {
            get {
                return this.dispositivoField;
            }
            set {
                this.dispositivoField = value;
                this.RaisePropertyChanged("Dispositivo");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=11)]
        public string Senha {
            get {
                return this.senhaField;
            }
            set {
                this.senhaField = value;
                this.RaisePropertyChanged("Senha");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=12)]
        public System.Nullable<System.DateTime> DataUltimaTrocaSenha {
            get {
                return this.dataUltimaTrocaSenhaField;
            }
            set {
                this.dataUltimaTrocaSenhaField = value;
                this.RaisePropertyChanged("DataUltimaTrocaSenha");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=13)]
        public string PeriodoTrocaSenha {
            get {
                return this.periodoTrocaSenhaField;
            }
            set {
                this.periodoTrocaSenhaField = value;
                this.RaisePropertyChanged("PeriodoTrocaSenha");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=14)]
        public long QtdePeriodosTrocaSenha {
            get {
                return this.qtdePeriodosTrocaSenhaField;
            }
            set {
                this.qtdePeriodosTrocaSenhaField = value;
                this.RaisePropertyChanged("QtdePeriodosTrocaSenha");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=15)]
        public string PodeTrocarSenha {
            get {
                return this.podeTrocarSenhaField;
            }
            set {
                this.podeTrocarSenhaField = value;
                this.RaisePropertyChanged("PodeTrocarSenha");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=16)]
        public string ObrigatorioTrocarSenha {
            get {
                return this.obrigatorioTrocarSenhaField;
            }
            set {
                this.obrigatorioTrocarSenhaField = value;
                this.RaisePropertyChanged("ObrigatorioTrocarSenha");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=17)]
        public string UsuarioMaster {
            get {
                return this.usuarioMasterField;
            }
            set {
                this.usuarioMasterField = value;
                this.RaisePropertyChanged("UsuarioMaster");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=18)]
        public string Agrupador {
            get {
                return this.agrupadorField;
            }
            set {
                this.agrupadorField = value;
                this.RaisePropertyChanged("Agrupador");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=19)]
        public System.Nullable<long> CodigoUsuarioDono {
            get {
                return this.codigoUsuarioDonoField;
            }
            set {
                this.codigoUsuarioDonoField = value;
                this.RaisePropertyChanged("CodigoUsuarioDono");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=20)]
        public int CodigoResponsavel {
            get {
                return this.codigoResponsavelField;
            }
            set {
                this.codigoResponsavelField = value;
                this.RaisePropertyChanged("CodigoResponsavel");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=21)]
        public string DescricaoEx {
            get {
                return this.descricaoExField;
            }
            set {
                this.descricaoExField = value;
                this.RaisePropertyChanged("DescricaoEx");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=22)]
        public string CodigoCDL {
            get {
                return this.codigoCDLField;
            }
            set {
                this.codigoCDLField = value;
                this.RaisePropertyChanged("CodigoCDL");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=23)]
        public string StatusEx {
            get {
                return this.statusExField;
            }
            set {
                this.statusExField = value;
                this.RaisePropertyChanged("StatusEx");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=24)]
        public CDL[] CDLs {
            get {
                return this.cDLsField;
            }
            set {
                this.cDLsField = value;
                this.RaisePropertyChanged("CDLs");
            }
        }
    }
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ActiveRecordLinqBaseOfUsuario))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(Usuario))]
    public abstract class ActiveRecordBaseOfUsuario : ActiveRecordBase {
    }
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class TipoDispositivo : ActiveRecordBaseOfTipoDispositivo {
        
        private string codigoField;
        
        private string preenchedoraField;
        
        private string verificaAssociadaField;
        
        private string descricaoExField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public string Codigo {
            get {
                return this.codigoField;
            }
            set {
                this.codigoField = value;
                this.RaisePropertyChanged("Codigo");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string Preenchedora {
            get {
                return this.preenchedoraField;
            }
            set {
                this.preenchedoraField = value;
                this.RaisePropertyChanged("Preenchedora");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string VerificaAssociada {
            get {
                return this.verificaAssociadaField;
            }
            set {
                this.verificaAssociadaField = value;
                this.RaisePropertyChanged("VerificaAssociada");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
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
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class Dispositivo : ActiveRecordBaseOfDispositivo {
        
        private string descricaoExField;
        
        private string descricaoExAssociadoField;
        
        private DispositivoKey keyField;
        
        private TipoDispositivo tipoDispositivoField;
        
        private long codigoField;
        
        private string codigoCDLField;
        
        private System.DateTime dataInstalacaoField;
        
        private System.Nullable<System.DateTime> dataValidadeField;
        
        private string responsavelField;
        
        private System.Nullable<long> prefixoTelefoneResponsavelField;
        
        private System.Nullable<long> telefoneResponsavelField;
        
        private System.Nullable<int> ramalResponsavelField;
        
        private char usaLinhaPrivadaField;
        
        private char dispositivoInternoExternoField;
        
        private string usuarioFixoField;
        
        private Usuario usuarioField;
        
        private System.Nullable<System.DateTime> dataUltimaAtualizacaoField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public string DescricaoEx {
            get {
                return this.descricaoExField;
            }
            set {
                this.descricaoExField = value;
                this.RaisePropertyChanged("DescricaoEx");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string DescricaoExAssociado {
            get {
                return this.descricaoExAssociadoField;
            }
            set {
                this.descricaoExAssociadoField = value;
                this.RaisePropertyChanged("DescricaoExAssociado");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public DispositivoKey Key {
            get {
                return this.keyField;
            }
            set {
                this.keyField = value;
                this.RaisePropertyChanged("Key");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public TipoDispositivo TipoDispositivo {
            get {
                return this.tipoDispositivoField;
            }
            set {
                this.tipoDispositivoField = value;
                this.RaisePropertyChanged("TipoDispositivo");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public long Codigo {
            get {
                return this.codigoField;
            }
            set {
                this.codigoField = value;
                this.RaisePropertyChanged("Codigo");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public string CodigoCDL {
            get {
                return this.codigoCDLField;
            }
            set {
                this.codigoCDLField = value;
                this.RaisePropertyChanged("CodigoCDL");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public System.DateTime DataInstalacao {
            get {
                return this.dataInstalacaoField;
            }
            set {
                this.dataInstalacaoField = value;
                this.RaisePropertyChanged("DataInstalacao");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=7)]
        public System.Nullable<System.DateTime> DataValidade {
            get {
                return this.dataValidadeField;
            }
            set {
                this.dataValidadeField = value;
                this.RaisePropertyChanged("DataValidade");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public string Responsavel {
            get {
                return this.responsavelField;
            }
            set {
                this.responsavelField = value;
                this.RaisePropertyChanged("Responsavel");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=9)]
        public System.Nullable<long> PrefixoTelefoneResponsavel {
            get {
                return this.prefixoTelefoneResponsavelField;
            }
            set {
                this.prefixoTelefoneResponsavelField = value;
                this.RaisePropertyChanged("PrefixoTelefoneResponsavel");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=10)]
        public System.Nullable<long> TelefoneResponsavel {
            get {
                return this.telefoneResponsavelField;
            }
            set {
                this.telefoneResponsavelField = value;
                this.RaisePropertyChanged("TelefoneResponsavel");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=11)]
        public System.Nullable<int> RamalResponsavel {
            get {
                return this.ramalResponsavelField;
            }
            set {
                this.ramalResponsavelField = value;
                this.RaisePropertyChanged("RamalResponsavel");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=12)]
        public char UsaLinhaPrivada {
            get {
                return this.usaLinhaPrivadaField;
            }
            set {
                this.usaLinhaPrivadaField = value;
                this.RaisePropertyChanged("UsaLinhaPrivada");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=13)]
        public char DispositivoInternoExterno {
            get {
                return this.dispositivoInternoExternoField;
            }
            set {
                this.dispositivoInternoExternoField = value;
                this.RaisePropertyChanged("DispositivoInternoExterno");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=14)]
        public string UsuarioFixo {
            get {
                return this.usuarioFixoField;
            }
            set {
                this.usuarioFixoField = value;
                this.RaisePropertyChanged("UsuarioFixo");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=15)]
        public Usuario Usuario {
            get {
                return this.usuarioField;
            }
            set {
                this.usuarioField = value;
                this.RaisePropertyChanged("Usuario");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=16)]
        public System.Nullable<System.DateTime> DataUltimaAtualizacao {
            get {
                return this.dataUltimaAtualizacaoField;
            }
            set {
                this.dataUltimaAtualizacaoField = value;
                this.RaisePropertyChanged("DataUltimaAtualizacao");
            }
        }
    }
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ActiveRecordLinqBaseOfRegistroFONAJE))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(RegistroFONAJE))]
    public abstract class ActiveRecordBaseOfRegistroFONAJE : ActiveRecordBase {
    }
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class RegistroFONAJE : ActiveRecordLinqBaseOfRegistroFONAJE {
        
        private long idField;
        
        private long cpfDevedorField;
        
        private string codigoCDLField;
        
        private System.DateTime dataCadastroField;
        
        private string nomeDevedorField;
        
        private long cEPField;
        
        private string ufField;
        
        private string enderecoField;
        
        private int numeroField;
        
        private string bairroField;
        
        private string cidadeField;
        
        private string cidadeOrigemField;
        
        private string uFOrigemField;
        
        private string complementoField;
        
        private string nomeCredorField;
        
        private System.Nullable<long> cpfCredorField;
        
        private System.Nullable<System.DateTime> dataDebitoField;
        
        private System.Nullable<decimal> valorField;
        
        private string informanteField;
        
        private string certidaoOficioField;
        
        private string numeroProcessoField;
        
        private System.Nullable<System.DateTime> dataNotificacaoField;
        
        private System.Nullable<System.DateTime> dataLiberacaoConsultaField;
        
        private System.Nullable<System.DateTime> dataExclusaoField;
        
        private char tipoPessoaDevedorField;
        
        private System.Nullable<char> tipoPessoaCredorField;
        
        private char flagVisualiza5AnosField;
        
        private Usuario usuarioField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public long ID {
            get {
                return this.idField;
            }
            set {
                this.idField = value;
                this.RaisePropertyChanged("ID");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public long CpfDevedor {
            get {
                return this.cpfDevedorField;
            }
            set {
                this.cpfDevedorField = value;
                this.RaisePropertyChanged("CpfDevedor");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string CodigoCDL {
            get {
                return this.codigoCDLField;
            }
            set {
                this.codigoCDLField = value;
                this.RaisePropertyChanged("CodigoCDL");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public System.DateTime DataCadastro {
            get {
                return this.dataCadastroField;
            }
            set {
                this.dataCadastroField = value;
                this.RaisePropertyChanged("DataCadastro");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public string NomeDevedor {
            get {
                return this.nomeDevedorField;
            }
            set {
                this.nomeDevedorField = value;
                this.RaisePropertyChanged("NomeDevedor");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public long CEP {
            get {
                return this.cEPField;
            }
            set {
                this.cEPField = value;
                this.RaisePropertyChanged("CEP");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public string UF {
            get {
                return this.ufField;
            }
            set {
                this.ufField = value;
                this.RaisePropertyChanged("UF");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public string Endereco {
            get {
                return this.enderecoField;
            }
            set {
                this.enderecoField = value;
                this.RaisePropertyChanged("Endereco");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public int Numero {
            get {
                return this.numeroField;
            }
            set {
                this.numeroField = value;
                this.RaisePropertyChanged("Numero");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=9)]
        public string Bairro {
            get {
                return this.bairroField;
            }
            set {
                this.bairroField = value;
                this.RaisePropertyChanged("Bairro");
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
        public string CidadeOrigem {
            get {
                return this.cidadeOrigemField;
            }
            set {
                this.cidadeOrigemField = value;
                this.RaisePropertyChanged("CidadeOrigem");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=12)]
        public string UFOrigem {
            get {
                return this.uFOrigemField;
            }
            set {
                this.uFOrigemField = value;
                this.RaisePropertyChanged("UFOrigem");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=13)]
        public string Complemento {
            get {
                return this.complementoField;
            }
            set {
                this.complementoField = value;
                this.RaisePropertyChanged("Complemento");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=14)]
        public string NomeCredor {
            get {
                return this.nomeCredorField;
            }
            set {
                this.nomeCredorField = value;
                this.RaisePropertyChanged("NomeCredor");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=15)]
        public System.Nullable<long> CpfCredor {
            get {
                return this.cpfCredorField;
            }
            set {
                this.cpfCredorField = value;
                this.RaisePropertyChanged("CpfCredor");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=16)]
        public System.Nullable<System.DateTime> DataDebito {
            get {
                return this.dataDebitoField;
            }
            set {
                this.dataDebitoField = value;
                this.RaisePropertyChanged("DataDebito");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=17)]
        public System.Nullable<decimal> Valor {
            get {
                return this.valorField;
            }
            set {
                this.valorField = value;
                this.RaisePropertyChanged("Valor");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=18)]
        public string Informante {
            get {
                return this.informanteField;
            }
            set {
                this.informanteField = value;
                this.RaisePropertyChanged("Informante");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=19)]
        public string CertidaoOficio {
            get {
                return this.certidaoOficioField;
            }
            set {
                this.certidaoOficioField = value;
                this.RaisePropertyChanged("CertidaoOficio");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=20)]
        public string NumeroProcesso {
            get {
                return this.numeroProcessoField;
            }
            set {
                this.numeroProcessoField = value;
                this.RaisePropertyChanged("NumeroProcesso");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=21)]
        public System.Nullable<System.DateTime> DataNotificacao {
            get {
                return this.dataNotificacaoField;
            }
            set {
                this.dataNotificacaoField = value;
                this.RaisePropertyChanged("DataNotificacao");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=22)]
        public System.Nullable<System.DateTime> DataLiberacaoConsulta {
            get {
                return this.dataLiberacaoConsultaField;
            }
            set {
                this.dataLiberacaoConsultaField = value;
                this.RaisePropertyChanged("DataLiberacaoConsulta");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=23)]
        public System.Nullable<System.DateTime> DataExclusao {
            get {
                return this.dataExclusaoField;
            }
            set {
                this.dataExclusaoField = value;
                this.RaisePropertyChanged("DataExclusao");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=24)]
        public char TipoPessoaDevedor {
            get {
                return this.tipoPessoaDevedorField;
            }
            set {
                this.tipoPessoaDevedorField = value;
                this.RaisePropertyChanged("TipoPessoaDevedor");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(IsNullable=true, Order=25)]
        public System.Nullable<char> TipoPessoaCredor {
            get {
                return this.tipoPessoaCredorField;
            }
            set {
                this.tipoPessoaCredorField = value;
                this.RaisePropertyChanged("TipoPessoaCredor");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=26)]
        public char FlagVisualiza5Anos {
            get {
                return this.flagVisualiza5AnosField;
            }
            set {
                this.flagVisualiza5AnosField = value;
                this.RaisePropertyChanged("FlagVisualiza5Anos");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=27)]
        public Usuario Usuario {
            get {
                return this.usuarioField;
            }
            set {
                this.usuarioField = value;
                this.RaisePropertyChanged("Usuario");
            }
        }
    }
}
