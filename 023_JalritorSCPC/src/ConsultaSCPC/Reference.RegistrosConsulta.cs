namespace Jalritor.SCPC.ConsultaSCPC {
    using Jalritor.SCPC.ManutencaoSCPC;
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class PassagemAnalitico : object, System.ComponentModel.INotifyPropertyChanged {
        
        private SPCAssociadoFilial associadoField;
        
        private Telefone telefoneField;
        
        private QualificacaoAssociado qualificacaoField;
        
        private TipoPassagemEnum tipoPassagemField;
        
        private string dataConsultaField;
        
        private string codigoCDLBaseConsultadaField;
        
        private string nomeCDLBaseConsultadaField;
        
        private string uFBaseConsultadaField;
        
        private int quantidadePassagensField;
        
        private ModoPassagemEnum flagModoPassagemField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public SPCAssociadoFilial Associado {
            get {
                return this.associadoField;
            }
            set {
                this.associadoField = value;
                this.RaisePropertyChanged("Associado");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public Telefone Telefone {
            get {
                return this.telefoneField;
            }
            set {
                this.telefoneField = value;
                this.RaisePropertyChanged("Telefone");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public QualificacaoAssociado Qualificacao {
            get {
                return this.qualificacaoField;
            }
            set {
                this.qualificacaoField = value;
                this.RaisePropertyChanged("Qualificacao");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public TipoPassagemEnum TipoPassagem {
            get {
                return this.tipoPassagemField;
            }
            set {
                this.tipoPassagemField = value;
                this.RaisePropertyChanged("TipoPassagem");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public string DataConsulta {
            get {
                return this.dataConsultaField;
            }
            set {
                this.dataConsultaField = value;
                this.RaisePropertyChanged("DataConsulta");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public string CodigoCDLBaseConsultada {
            get {
                return this.codigoCDLBaseConsultadaField;
            }
            set {
                this.codigoCDLBaseConsultadaField = value;
                this.RaisePropertyChanged("CodigoCDLBaseConsultada");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public string NomeCDLBaseConsultada {
            get {
                return this.nomeCDLBaseConsultadaField;
            }
            set {
                this.nomeCDLBaseConsultadaField = value;
                this.RaisePropertyChanged("NomeCDLBaseConsultada");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public string UFBaseConsultada {
            get {
                return this.uFBaseConsultadaField;
            }
            set {
                this.uFBaseConsultadaField = value;
                this.RaisePropertyChanged("UFBaseConsultada");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public int QuantidadePassagens {
            get {
                return this.quantidadePassagensField;
            }
            set {
                this.quantidadePassagensField = value;
                this.RaisePropertyChanged("QuantidadePassagens");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=9)]
        public ModoPassagemEnum FlagModoPassagem {
            get {
                return this.flagModoPassagemField;
            }
            set {
                this.flagModoPassagemField = value;
                this.RaisePropertyChanged("FlagModoPassagem");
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
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class ChequePreDatado : object, System.ComponentModel.INotifyPropertyChanged {
        
        private int numeroLoteField;
        
        private int numeroChequeField;
        
        private string dataCadastroField;
        
        private string dataDepositoField;
        
        private decimal valorChequeField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public int NumeroLote {
            get {
                return this.numeroLoteField;
            }
            set {
                this.numeroLoteField = value;
                this.RaisePropertyChanged("NumeroLote");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public int NumeroCheque {
            get {
                return this.numeroChequeField;
            }
            set {
                this.numeroChequeField = value;
                this.RaisePropertyChanged("NumeroCheque");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string DataCadastro {
            get {
                return this.dataCadastroField;
            }
            set {
                this.dataCadastroField = value;
                this.RaisePropertyChanged("DataCadastro");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public string DataDeposito {
            get {
                return this.dataDepositoField;
            }
            set {
                this.dataDepositoField = value;
                this.RaisePropertyChanged("DataDeposito");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public decimal ValorCheque {
            get {
                return this.valorChequeField;
            }
            set {
                this.valorChequeField = value;
                this.RaisePropertyChanged("ValorCheque");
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
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class LoteChequePreDatado : object, System.ComponentModel.INotifyPropertyChanged {
        
        private Banco bancoField;
        
        private Agencia agenciaField;
        
        private SPCAssociadoFilial associadoField;
        
        private QualificacaoAssociado qualificacaoField;
        
        private int numeroLoteField;
        
        private string dataOperacaoField;
        
        private string contaCorrenteField;
        
        private int contaDesdeField;
        
        private int chequeInicialField;
        
        private int chequeFinalField;
        
        private ChequePreDatado[] chequesPreDatadosField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public Banco Banco {
            get {
                return this.bancoField;
            }
            set {
                this.bancoField = value;
                this.RaisePropertyChanged("Banco");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public Agencia Agencia {
            get {
                return this.agenciaField;
            }
            set {
                this.agenciaField = value;
                this.RaisePropertyChanged("Agencia");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public SPCAssociadoFilial Associado {
            get {
                return this.associadoField;
            }
            set {
                this.associadoField = value;
                this.RaisePropertyChanged("Associado");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public QualificacaoAssociado Qualificacao {
            get {
                return this.qualificacaoField;
            }
            set {
                this.qualificacaoField = value;
                this.RaisePropertyChanged("Qualificacao");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public int NumeroLote {
            get {
                return this.numeroLoteField;
            }
            set {
                this.numeroLoteField = value;
                this.RaisePropertyChanged("NumeroLote");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public string DataOperacao {
            get {
                return this.dataOperacaoField;
            }
            set {
                this.dataOperacaoField = value;
                this.RaisePropertyChanged("DataOperacao");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public string ContaCorrente {
            get {
                return this.contaCorrenteField;
            }
            set {
                this.contaCorrenteField = value;
                this.RaisePropertyChanged("ContaCorrente");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public int ContaDesde {
            get {
                return this.contaDesdeField;
            }
            set {
                this.contaDesdeField = value;
                this.RaisePropertyChanged("ContaDesde");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public int ChequeInicial {
            get {
                return this.chequeInicialField;
            }
            set {
                this.chequeInicialField = value;
                this.RaisePropertyChanged("ChequeInicial");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=9)]
        public int ChequeFinal {
            get {
                return this.chequeFinalField;
            }
            set {
                this.chequeFinalField = value;
                this.RaisePropertyChanged("ChequeFinal");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute(Order=10)]
        public ChequePreDatado[] ChequesPreDatados {
            get {
                return this.chequesPreDatadosField;
            }
            set {
                this.chequesPreDatadosField = value;
                this.RaisePropertyChanged("ChequesPreDatados");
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
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class RetornoConsultaBanrisulMotivodevolucao : object, System.ComponentModel.INotifyPropertyChanged {
        
        private MotivoDevolucao motivoDevolucaoField;
        
        private int numeroChequeField;
        
        /// <remarks/>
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
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public int NumeroCheque {
            get {
                return this.numeroChequeField;
            }
            set {
                this.numeroChequeField = value;
                this.RaisePropertyChanged("NumeroCheque");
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
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class RetornoConsultaBanrisul : object, System.ComponentModel.INotifyPropertyChanged {
        
        private StatusConsultaEnum statusField;
        
        private CodigoRetornoEnum codigoRetornoField;
        
        private string mensagemField;
        
        private RetornoConsultaBanrisulMotivodevolucao[] chequesBloqueadosField;
        
        /// <remarks/>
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
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public CodigoRetornoEnum CodigoRetorno {
            get {
                return this.codigoRetornoField;
            }
            set {
                this.codigoRetornoField = value;
                this.RaisePropertyChanged("CodigoRetorno");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string Mensagem {
            get {
                return this.mensagemField;
            }
            set {
                this.mensagemField = value;
                this.RaisePropertyChanged("Mensagem");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute(Order=3)]
        public RetornoConsultaBanrisulMotivodevolucao[] ChequesBloqueados {
            get {
                return this.chequesBloqueadosField;
            }
            set {
                this.chequesBloqueadosField = value;
                this.RaisePropertyChanged("ChequesBloqueados");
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
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class Alerta : object, System.ComponentModel.INotifyPropertyChanged {
        
        private Banco bancoField;
        
        private Agencia agenciaField;
        
        private MotivoDevolucao motivoDevolucaoField;
        
        private int sequencialField;
        
        private string tipoAlertaField;
        
        private int chequeInicialField;
        
        private int chequeFinalField;
        
        private string contaCorrenteField;
        
        private string dataInclusaoField;
        
        private string dataOcorrenciaField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public Banco Banco {
            get {
                return this.bancoField;
            }
            set {
                this.bancoField = value;
                this.RaisePropertyChanged("Banco");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public Agencia Agencia {
            get {
                return this.agenciaField;
            }
            set {
                this.agenciaField = value;
                this.RaisePropertyChanged("Agencia");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public MotivoDevolucao MotivoDevolucao {
            get {
                return this.motivoDevolucaoField;
            }
            set {
                this.motivoDevolucaoField = value;
                this.RaisePropertyChanged("MotivoDevolucao");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public int Sequencial {
            get {
                return this.sequencialField;
            }
            set {
                this.sequencialField = value;
                this.RaisePropertyChanged("Sequencial");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public string TipoAlerta {
            get {
                return this.tipoAlertaField;
            }
            set {
                this.tipoAlertaField = value;
                this.RaisePropertyChanged("TipoAlerta");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public int ChequeInicial {
            get {
                return this.chequeInicialField;
            }
            set {
                this.chequeInicialField = value;
                this.RaisePropertyChanged("ChequeInicial");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public int ChequeFinal {
            get {
                return this.chequeFinalField;
            }
            set {
                this.chequeFinalField = value;
                this.RaisePropertyChanged("ChequeFinal");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public string ContaCorrente {
            get {
                return this.contaCorrenteField;
            }
            set {
                this.contaCorrenteField = value;
                this.RaisePropertyChanged("ContaCorrente");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public string DataInclusao {
            get {
                return this.dataInclusaoField;
            }
            set {
                this.dataInclusaoField = value;
                this.RaisePropertyChanged("DataInclusao");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=9)]
        public string DataOcorrencia {
            get {
                return this.dataOcorrenciaField;
            }
            set {
                this.dataOcorrenciaField = value;
                this.RaisePropertyChanged("DataOcorrencia");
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
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class Bacen : object, System.ComponentModel.INotifyPropertyChanged {
        
        private Banco bancoField;
        
        private Agencia agenciaField;
        
        private MotivoDevolucao motivoDevolucaoField;
        
        private int quantidadeChequesField;
        
        private string dataInclusaoBacenField;
        
        private string dataInclusaoSPCField;
        
        private string dataBloqueioJudicialField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public Banco Banco {
            get {
                return this.bancoField;
            }
            set {
                this.bancoField = value;
                this.RaisePropertyChanged("Banco");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public Agencia Agencia {
            get {
                return this.agenciaField;
            }
            set {
                this.agenciaField = value;
                this.RaisePropertyChanged("Agencia");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public MotivoDevolucao MotivoDevolucao {
            get {
                return this.motivoDevolucaoField;
            }
            set {
                this.motivoDevolucaoField = value;
                this.RaisePropertyChanged("MotivoDevolucao");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public int QuantidadeCheques {
            get {
                return this.quantidadeChequesField;
            }
            set {
                this.quantidadeChequesField = value;
                this.RaisePropertyChanged("QuantidadeCheques");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public string DataInclusaoBacen {
            get {
                return this.dataInclusaoBacenField;
            }
            set {
                this.dataInclusaoBacenField = value;
                this.RaisePropertyChanged("DataInclusaoBacen");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public string DataInclusaoSPC {
            get {
                return this.dataInclusaoSPCField;
            }
            set {
                this.dataInclusaoSPCField = value;
                this.RaisePropertyChanged("DataInclusaoSPC");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public string DataBloqueioJudicial {
            get {
                return this.dataBloqueioJudicialField;
            }
            set {
                this.dataBloqueioJudicialField = value;
                this.RaisePropertyChanged("DataBloqueioJudicial");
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
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class ChequeSPCLocal : object, System.ComponentModel.INotifyPropertyChanged {
        
        private StatusConsultaEnum statusField;
        
        private RegistroCheque[] registrosField;
        
        private Bacen[] bacenField;
        
        private Alerta[] alertasField;
        
        private RetornoConsultaBanrisul banrisulField;
        
        private PassagemSintetico passagensField;
        
        private LoteChequePreDatado[] lotesChequePreField;
        
        /// <remarks/>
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
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute(Order=1)]
        public RegistroCheque[] Registros {
            get {
                return this.registrosField;
            }
            set {
                this.registrosField = value;
                this.RaisePropertyChanged("Registros");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute(Order=2)]
        public Bacen[] Bacen {
            get {
                return this.bacenField;
            }
            set {
                this.bacenField = value;
                this.RaisePropertyChanged("Bacen");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute(Order=3)]
        public Alerta[] Alertas {
            get {
                return this.alertasField;
            }
            set {
                this.alertasField = value;
                this.RaisePropertyChanged("Alertas");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public RetornoConsultaBanrisul Banrisul {
            get {
                return this.banrisulField;
            }
            set {
                this.banrisulField = value;
                this.RaisePropertyChanged("Banrisul");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public PassagemSintetico Passagens {
            get {
                return this.passagensField;
            }
            set {
                this.passagensField = value;
                this.RaisePropertyChanged("Passagens");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlArrayAttribute(Order=6)]
        public LoteChequePreDatado[] LotesChequePre {
            get {
                return this.lotesChequePreField;
            }
            set {
                this.lotesChequePreField = value;
                this.RaisePropertyChanged("LotesChequePre");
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
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(RegistroCheque))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(RegistroCredito))]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class Registro : object, System.ComponentModel.INotifyPropertyChanged {
        
        private SPCAssociadoFilial associadoField;
        
        private QualificacaoAssociado qualificacaoField;
        
        private string numeroDocumentoField;
        
        private string dataCadastroField;
        
        private string dataInclusaoField;
        
        private string dataAtrasoField;
        
        private string dataCancelamentoProvisorioField;
        
        private decimal valorDividaField;
        
        private string observacaoField;
        
        private string empresaCredoraField;
        
        private string flagCompradorFiadorField;
        
        private string nomeAfiancadoField;
        
        private string dataNotificacaoField;
        
        private string dataLiberacaoConsultaField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public SPCAssociadoFilial Associado {
            get {
                return this.associadoField;
            }
            set {
                this.associadoField = value;
                this.RaisePropertyChanged("Associado");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public QualificacaoAssociado Qualificacao {
            get {
                return this.qualificacaoField;
            }
            set {
                this.qualificacaoField = value;
                this.RaisePropertyChanged("Qualificacao");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string NumeroDocumento {
            get {
                return this.numeroDocumentoField;
            }
            set {
                this.numeroDocumentoField = value;
                this.RaisePropertyChanged("NumeroDocumento");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public string DataCadastro {
            get {
                return this.dataCadastroField;
            }
            set {
                this.dataCadastroField = value;
                this.RaisePropertyChanged("DataCadastro");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public string DataInclusao {
            get {
                return this.dataInclusaoField;
            }
            set {
                this.dataInclusaoField = value;
                this.RaisePropertyChanged("DataInclusao");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=5)]
        public string DataAtraso {
            get {
                return this.dataAtrasoField;
            }
            set {
                this.dataAtrasoField = value;
                this.RaisePropertyChanged("DataAtraso");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=6)]
        public string DataCancelamentoProvisorio {
            get {
                return this.dataCancelamentoProvisorioField;
            }
            set {
                this.dataCancelamentoProvisorioField = value;
                this.RaisePropertyChanged("DataCancelamentoProvisorio");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=7)]
        public decimal ValorDivida {
            get {
                return this.valorDividaField;
            }
            set {
                this.valorDividaField = value;
                this.RaisePropertyChanged("ValorDivida");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=8)]
        public string Observacao {
            get {
                return this.observacaoField;
            }
            set {
                this.observacaoField = value;
                this.RaisePropertyChanged("Observacao");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=9)]
        public string EmpresaCredora {
            get {
                return this.empresaCredoraField;
            }
            set {
                this.empresaCredoraField = value;
                this.RaisePropertyChanged("EmpresaCredora");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=10)]
        public string FlagCompradorFiador {
            get {
                return this.flagCompradorFiadorField;
            }
            set {
                this.flagCompradorFiadorField = value;
                this.RaisePropertyChanged("FlagCompradorFiador");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=11)]
        public string NomeAfiancado {
            get {
                return this.nomeAfiancadoField;
            }
            set {
                this.nomeAfiancadoField = value;
                this.RaisePropertyChanged("NomeAfiancado");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=12)]
        public string DataNotificacao {
            get {
                return this.dataNotificacaoField;
            }
            set {
                this.dataNotificacaoField = value;
                this.RaisePropertyChanged("DataNotificacao");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=13)]
        public string DataLiberacaoConsulta {
            get {
                return this.dataLiberacaoConsultaField;
            }
            set {
                this.dataLiberacaoConsultaField = value;
                this.RaisePropertyChanged("DataLiberacaoConsulta");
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
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3056.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class ObservacaoComplementar : object, System.ComponentModel.INotifyPropertyChanged {
        
        private SPCAssociadoFilial associadoField;
        
        private int sequencialField;
        
        private string dataOcorrenciaField;
        
        private string observacaoField;
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public SPCAssociadoFilial Associado {
            get {
                return this.associadoField;
            }
            set {
                this.associadoField = value;
                this.RaisePropertyChanged("Associado");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public int Sequencial {
            get {
                return this.sequencialField;
            }
            set {
                this.sequencialField = value;
                this.RaisePropertyChanged("Sequencial");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string DataOcorrencia {
            get {
                return this.dataOcorrenciaField;
            }
            set {
                this.dataOcorrenciaField = value;
                this.RaisePropertyChanged("DataOcorrencia");
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public string Observacao {
            get {
                return this.observacaoField;
            }
            set {
                this.observacaoField = value;
                this.RaisePropertyChanged("Observacao");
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
