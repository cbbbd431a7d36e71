#pragma warning disable 1591

namespace Jalritor.SCPC.ManutencaoSCPC {
    using Jalritor.SCPC.ConsultaSCPC;
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class PessoaJuridicaSPCNacional : object, System.ComponentModel.INotifyPropertyChanged {
        
        private StatusConsultaEnum statusField;
        
        private JNInformacaoCadastralEnderecamento[] enderecosField;
        
        private JNInformacaoSocioAdministrador[] sociosField;
        
        private JNProtestoPessoaFisicaInformacaoParticipacaoOutraEmpresa[] participacoesField;
        
        private JNProtestoPessoaFisicaInformacaoProtesto[] resumoProtestosField;
        
        private JNInformacaoAcaoJuridicaUltimoTituloProtestadoOutros[] registrosField;
        
        private JNProtestoPessoaFisicaInformacaoChequeSemFundos[] chequesSemFundosField;
        
        private ACSPPJAcoesCiveis acoesCiveisField;
        
        private ACSPPJSinteseInformacaoCadastral sinteseInformacoesCadastraisField;
        
        private ACSPPJDevolucoesInformadasUsuario[] devolucoesInformadasUsuarioField;
        
        private ACSPPJScore scoreField;
        
        private ACSPPJSegmento segmentoField;
        
        private ACSPPJInformacaoCadastral informacoesCadastraisField;
        
        private ACSPPJAntecessora[] antecessorasField;
        
        private ACSPPJEmpresaConsultadaParticipante[] empresasConsultadasParticipantesField;
        
        private ACSPPJRelacaoParticipantes[] relacoesParticipantesField;
        
        private ACSPPJRamosAtividade[] ramosAtividadeField;
        
        private ACSPPJAnaliseSetorial[] analiseSetoriaisField;
        
        private ACSPPJOutrosParticipantes[] outrosParticipantesField;
        
        private ACSPPJRestricao[] restricoesField;
        
        private ACSPPJFalenciaRecuperacaoJudicial falenciaRecuperacaoJudicialField;
        
        private ACSPPJTitulosProtestados titulosProtestadosField;
        
        private ACSPPJRegistrosDebitos registrosDebitosField;
        
        private ACSPPJUltimasConsultas ultimasConsultasField;
        
        private ACSPPJParticipanteSintetico[] participantesSinteticoField;
        
        private ACSPPJInformacaoComplementar[] informacoesComplementaresField;
        
        private string mensagemErroField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public StatusConsultaEnum Status {
            get {
                return this.statusField;
            }
            set {
                this.statusField = value;
                this.RaisePropertyChanged("Status");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=1)]
        public JNInformacaoCadastralEnderecamento[] Enderecos {
            get {
                return this.enderecosField;
            }
            set {
                this.enderecosField = value;
                this.RaisePropertyChanged("Enderecos");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=2)]
        public JNInformacaoSocioAdministrador[] Socios {
            get {
                return this.sociosField;
            }
            set {
                this.sociosField = value;
                this.RaisePropertyChanged("Socios");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=3)]
        public JNProtestoPessoaFisicaInformacaoParticipacaoOutraEmpresa[] Participacoes {
            get {
                return this.participacoesField;
            }
            set {
                this.participacoesField = value;
                this.RaisePropertyChanged("Participacoes");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=4)]
        public JNProtestoPessoaFisicaInformacaoProtesto[] ResumoProtestos {
            get {
                return this.resumoProtestosField;
            }
            set {
                this.resumoProtestosField = value;
                this.RaisePropertyChanged("ResumoProtestos");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=5)]
        public JNInformacaoAcaoJuridicaUltimoTituloProtestadoOutros[] Registros {
            get {
                return this.registrosField;
            }
            set {
                this.registrosField = value;
                this.RaisePropertyChanged("Registros");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=6)]
        public JNProtestoPessoaFisicaInformacaoChequeSemFundos[] ChequesSemFundos {
            get {
                return this.chequesSemFundosField;
            }
            set {
                this.chequesSemFundosField = value;
                this.RaisePropertyChanged("ChequesSemFundos");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public ACSPPJAcoesCiveis AcoesCiveis {
            get {
                return this.acoesCiveisField;
            }
            set {
                this.acoesCiveisField = value;
                this.RaisePropertyChanged("AcoesCiveis");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public ACSPPJSinteseInformacaoCadastral SinteseInformacoesCadastrais {
            get {
                return this.sinteseInformacoesCadastraisField;
            }
            set {
                this.sinteseInformacoesCadastraisField = value;
                this.RaisePropertyChanged("SinteseInformacoesCadastrais");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=9)]
        public ACSPPJDevolucoesInformadasUsuario[] DevolucoesInformadasUsuario {
            get {
                return this.devolucoesInformadasUsuarioField;
            }
            set {
                this.devolucoesInformadasUsuarioField = value;
                this.RaisePropertyChanged("DevolucoesInformadasUsuario");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=10)]
        public ACSPPJScore Score {
            get {
                return this.scoreField;
            }
            set {
                this.scoreField = value;
                this.RaisePropertyChanged("Score");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=11)]
        public ACSPPJSegmento Segmento {
            get {
                return this.segmentoField;
            }
            set {
                this.segmentoField = value;
                this.RaisePropertyChanged("Segmento");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=12)]
        public ACSPPJInformacaoCadastral InformacoesCadastrais {
            get {
                return this.informacoesCadastraisField;
            }
            set {
                this.informacoesCadastraisField = value;
                this.RaisePropertyChanged("InformacoesCadastrais");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=13)]
        public ACSPPJAntecessora[] Antecessoras {
            get {
                return this.antecessorasField;
            }
            set {
                this.antecessorasField = value;
                this.RaisePropertyChanged("Antecessoras");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=14)]
        public ACSPPJEmpresaConsultadaParticipante[] EmpresasConsultadasParticipantes {
            get {
                return this.empresasConsultadasParticipantesField;
            }
            set {
                this.empresasConsultadasParticipantesField = value;
                this.RaisePropertyChanged("EmpresasConsultadasParticipantes");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=15)]
        public ACSPPJRelacaoParticipantes[] RelacoesParticipantes {
            get {
                return this.relacoesParticipantesField;
            }
            set {
                this.relacoesParticipantesField = value;
                this.RaisePropertyChanged("RelacoesParticipantes");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=16)]
        public ACSPPJRamosAtividade[] RamosAtividade {
            get {
                return this.ramosAtividadeField;
            }
            set {
                this.ramosAtividadeField = value;
                this.RaisePropertyChanged("RamosAtividade");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=17)]
        public ACSPPJAnaliseSetorial[] AnaliseSetoriais {
            get {
                return this.analiseSetoriaisField;
            }
            set {
                this.analiseSetoriaisField = value;
                this.RaisePropertyChanged("AnaliseSetoriais");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=18)]
        public ACSPPJOutrosParticipantes[] OutrosParticipantes {
            get {
                return this.outrosParticipantesField;
            }
            set {
                this.outrosParticipantesField = value;
                this.RaisePropertyChanged("OutrosParticipantes");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=19)]
        public ACSPPJRestricao[] Restricoes {
            get {
                return this.restricoesField;
            }
            set {
                this.restricoesField = value;
                this.RaisePropertyChanged("Restricoes");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=20)]
        public ACSPPJFalenciaRecuperacaoJudicial FalenciaRecuperacaoJudicial {
            get {
                return this.falenciaRecuperacaoJudicialField;
            }
            set {
                this.falenciaRecuperacaoJudicialField = value;
                this.RaisePropertyChanged("FalenciaRecuperacaoJudicial");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=21)]
        public ACSPPJTitulosProtestados TitulosProtestados {
            get {
                return this.titulosProtestadosField;
            }
            set {
                this.titulosProtestadosField = value;
                this.RaisePropertyChanged("TitulosProtestados");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=22)]
        public ACSPPJRegistrosDebitos RegistrosDebitos {
            get {
                return this.registrosDebitosField;
            }
            set {
                this.registrosDebitosField = value;
                this.RaisePropertyChanged("RegistrosDebitos");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=23)]
        public ACSPPJUltimasConsultas UltimasConsultas {
            get {
                return this.ultimasConsultasField;
            }
            set {
                this.ultimasConsultasField = value;
                this.RaisePropertyChanged("UltimasConsultas");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=24)]
        public ACSPPJParticipanteSintetico[] ParticipantesSintetico {
            get {
                return this.participantesSinteticoField;
            }
            set {
                this.participantesSinteticoField = value;
                this.RaisePropertyChanged("ParticipantesSintetico");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=25)]
        public ACSPPJInformacaoComplementar[] InformacoesComplementares {
            get {
                return this.informacoesComplementaresField;
            }
            set {
                this.informacoesComplementaresField = value;
                this.RaisePropertyChanged("InformacoesComplementares");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=26)]
        public string MensagemErro {
            get {
                return this.mensagemErroField;
            }
            set {
                this.mensagemErroField = value;
                this.RaisePropertyChanged("MensagemErro");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class DadoRelacionadoTelefoneConsultadoChequeNacional : object, System.ComponentModel.INotifyPropertyChanged {
        
        private Telefone telefoneField;
        
        private long cPFCNPJPessoaField;
        
        private CPFCNPJEnum tipoCpfCnpjField;
        
        private string nomeField;
        
        private int cEPField;
        
        private string enderecoField;
        
        private string bairroField;
        
        private string cidadeField;
        
        private string estadoField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public Telefone Telefone {
            get {
                return this.telefoneField;
            }
            set {
                this.telefoneField = value;
                this.RaisePropertyChanged("Telefone");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public long CPFCNPJPessoa {
            get {
                return this.cPFCNPJPessoaField;
            }
            set {
                this.cPFCNPJPessoaField = value;
                this.RaisePropertyChanged("CPFCNPJPessoa");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public CPFCNPJEnum TipoCpfCnpj {
            get {
                return this.tipoCpfCnpjField;
            }
            set {
                this.tipoCpfCnpjField = value;
                this.RaisePropertyChanged("TipoCpfCnpj");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public string Nome {
            get {
                return this.nomeField;
            }
            set {
                this.nomeField = value;
                this.RaisePropertyChanged("Nome");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public int CEP {
            get {
                return this.cEPField;
            }
            set {
                this.cEPField = value;
                this.RaisePropertyChanged("CEP");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public string Endereco {
            get {
                return this.enderecoField;
            }
            set {
                this.enderecoField = value;
                this.RaisePropertyChanged("Endereco");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public string Bairro {
            get {
                return this.bairroField;
            }
            set {
                this.bairroField = value;
                this.RaisePropertyChanged("Bairro");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public string Cidade {
            get {
                return this.cidadeField;
            }
            set {
                this.cidadeField = value;
                this.RaisePropertyChanged("Cidade");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public string Estado {
            get {
                return this.estadoField;
            }
            set {
                this.estadoField = value;
                this.RaisePropertyChanged("Estado");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class Telefone : object, System.ComponentModel.INotifyPropertyChanged {
        
        private int dDDField;
        
        private long numeroField;
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public int DDD {
            get {
                return this.dDDField;
            }
            set {
                this.dDDField = value;
                this.RaisePropertyChanged("DDD");
            }
        }
        
        [System.Xml.Serialization.XmlAttributeAttribute()]
        public long Numero {
            get {
                return this.numeroField;
            }
            set {
                this.numeroField = value;
                this.RaisePropertyChanged("Numero");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class ChequeSPCNacional : object, System.ComponentModel.INotifyPropertyChanged {
        
        private StatusConsultaEnum statusField;
        
        private HeaderConsultaChequeNacional[] registrosField;
        
        private DadoRelacionadoTelefoneConsultadoChequeNacional[] confirmacaoTelefoneField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public StatusConsultaEnum Status {
            get {
                return this.statusField;
            }
            set {
                this.statusField = value;
                this.RaisePropertyChanged("Status");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=1)]
        public HeaderConsultaChequeNacional[] Registros {
            get {
                return this.registrosField;
            }
            set {
                this.registrosField = value;
                this.RaisePropertyChanged("Registros");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=2)]
        public DadoRelacionadoTelefoneConsultadoChequeNacional[] ConfirmacaoTelefone {
            get {
                return this.confirmacaoTelefoneField;
            }
            set {
                this.confirmacaoTelefoneField = value;
                this.RaisePropertyChanged("ConfirmacaoTelefone");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class SustadoChequeNacional : object, System.ComponentModel.INotifyPropertyChanged {
        
        private MotivoDevolucao motivoDevolucaoField;
        
        private TipoInformacaoEnum tipoInformacaoField;
        
        private int bancoField;
        
        private int agenciaField;
        
        private string contaCorrenteField;
        
        private long chequeInicialField;
        
        private long chequeFinalField;
        
        private string dataOcorrenciaField;
        
        private decimal valorField;
        
        private string nomeAssociadoInformanteField;
        
        private long cPFCNPJPessoaField;
        
        private CPFCNPJEnum tipoCpfCnpjField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public MotivoDevolucao MotivoDevolucao {
            get {
                return this.motivoDevolucaoField;
            }
            set {
                this.motivoDevolucaoField = value;
                this.RaisePropertyChanged("MotivoDevolucao");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public TipoInformacaoEnum TipoInformacao {
            get {
                return this.tipoInformacaoField;
            }
            set {
                this.tipoInformacaoField = value;
                this.RaisePropertyChanged("TipoInformacao");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public int Banco {
            get {
                return this.bancoField;
            }
            set {
                this.bancoField = value;
                this.RaisePropertyChanged("Banco");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public int Agencia {
            get {
                return this.agenciaField;
            }
            set {
                this.agenciaField = value;
                this.RaisePropertyChanged("Agencia");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public string ContaCorrente {
            get {
                return this.contaCorrenteField;
            }
            set {
                this.contaCorrenteField = value;
                this.RaisePropertyChanged("ContaCorrente");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public long ChequeInicial {
            get {
                return this.chequeInicialField;
            }
            set {
                this.chequeInicialField = value;
                this.RaisePropertyChanged("ChequeInicial");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public long ChequeFinal {
            get {
                return this.chequeFinalField;
            }
            set {
                this.chequeFinalField = value;
                this.RaisePropertyChanged("ChequeFinal");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public string DataOcorrencia {
            get {
                return this.dataOcorrenciaField;
            }
            set {
                this.dataOcorrenciaField = value;
                this.RaisePropertyChanged("DataOcorrencia");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public decimal Valor {
            get {
                return this.valorField;
            }
            set {
                this.valorField = value;
                this.RaisePropertyChanged("Valor");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=9)]
        public string NomeAssociadoInformante {
            get {
                return this.nomeAssociadoInformanteField;
            }
            set {
                this.nomeAssociadoInformanteField = value;
                this.RaisePropertyChanged("NomeAssociadoInformante");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=10)]
        public long CPFCNPJPessoa {
            get {
                return this.cPFCNPJPessoaField;
            }
            set {
                this.cPFCNPJPessoaField = value;
                this.RaisePropertyChanged("CPFCNPJPessoa");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=11)]
        public CPFCNPJEnum TipoCpfCnpj {
            get {
                return this.tipoCpfCnpjField;
            }
            set {
                this.tipoCpfCnpjField = value;
                this.RaisePropertyChanged("TipoCpfCnpj");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class InformacaoComplementarChequeNacional : object, System.ComponentModel.INotifyPropertyChanged {
        
        private string textoInformacaoComplementarField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public string TextoInformacaoComplementar {
            get {
                return this.textoInformacaoComplementarField;
            }
            set {
                this.textoInformacaoComplementarField = value;
                this.RaisePropertyChanged("TextoInformacaoComplementar");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(HeaderConsultaSPCNacional))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(HeaderConsultaChequeNacional))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(InformacaoReceitaFederal))]
    public class CpfCnpjPessoa : object, System.ComponentModel.INotifyPropertyChanged {
        
        private long cPFCNPJPessoaField;
        
        private CPFCNPJEnum tipoCpfCnpjField;
        
        private string nomePessoaField;
        
        private string dataNascimentoField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public long CPFCNPJPessoa {
            get {
                return this.cPFCNPJPessoaField;
            }
            set {
                this.cPFCNPJPessoaField = value;
                this.RaisePropertyChanged("CPFCNPJPessoa");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public CPFCNPJEnum TipoCpfCnpj {
            get {
                return this.tipoCpfCnpjField;
            }
            set {
                this.tipoCpfCnpjField = value;
                this.RaisePropertyChanged("TipoCpfCnpj");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string NomePessoa {
            get {
                return this.nomePessoaField;
            }
            set {
                this.nomePessoaField = value;
                this.RaisePropertyChanged("NomePessoa");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public string DataNascimento {
            get {
                return this.dataNascimentoField;
            }
            set {
                this.dataNascimentoField = value;
                this.RaisePropertyChanged("DataNascimento");
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}

#pragma warning restore 1591
