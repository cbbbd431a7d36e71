namespace Jalritor.NFS_e.Agile_1_0.Serializacao.servico_nfse {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public class tcNfse {
        private string numeroField;
        private string codigoAutenticidadeField;
        private System.DateTime dataEmissaoField;
        private tcSituacaoNfse situacaoNfseField;
        private tcIdentificacaoOrgaoGerador identificacaoOrgaoGeradorField;
        private tcDadosPrestador dadosPrestadorField;
        private tcDeclaracaoPrestacaoServico declaracaoPrestacaoServicoField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType = "nonNegativeInteger")]
        public string Numero {
            get {
                return this.numeroField;
            }
            set {
                this.numeroField = value;
            }
        }

        /// <remarks/>
        public string CodigoAutenticidade {
            get {
                return this.codigoAutenticidadeField;
            }
            set {
                this.codigoAutenticidadeField = value;
            }
        }

        /// <remarks/>
        public System.DateTime DataEmissao {
            get {
                return this.dataEmissaoField;
            }
            set {
                this.dataEmissaoField = value;
            }
        }

        /// <remarks/>
        public tcSituacaoNfse SituacaoNfse {
            get {
                return this.situacaoNfseField;
            }
            set {
                this.situacaoNfseField = value;
            }
        }

        /// <remarks/>
        public tcIdentificacaoOrgaoGerador IdentificacaoOrgaoGerador {
            get {
                return this.identificacaoOrgaoGeradorField;
            }
            set {
                this.identificacaoOrgaoGeradorField = value;
            }
        }

        /// <remarks/>
        public tcDadosPrestador DadosPrestador {
            get {
                return this.dadosPrestadorField;
            }
            set {
                this.dadosPrestadorField = value;
            }
        }

        /// <remarks/>
        public tcDeclaracaoPrestacaoServico DeclaracaoPrestacaoServico {
            get {
                return this.declaracaoPrestacaoServicoField;
            }
            set {
                this.declaracaoPrestacaoServicoField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public class tcSituacaoNfse {
        private string codigoField;
        private string descricaoField;
        private System.DateTime dataCancelamentoField;
        private bool dataCancelamentoFieldSpecified;
        private string codigoCancelamentoField;
        private string motivoCancelamentoField;
        private string justificativaCancelamentoField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType = "integer")]
        public string Codigo {
            get {
                return this.codigoField;
            }
            set {
                this.codigoField = value;
            }
        }

        /// <remarks/>
        public string Descricao {
            get {
                return this.descricaoField;
            }
            set {
                this.descricaoField = value;
            }
        }

        /// <remarks/>
        public System.DateTime DataCancelamento {
            get {
                return this.dataCancelamentoField;
            }
            set {
                this.dataCancelamentoField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool DataCancelamentoSpecified {
            get {
                return this.dataCancelamentoFieldSpecified;
            }
            set {
                this.dataCancelamentoFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType = "integer")]
        public string CodigoCancelamento {
            get {
                return this.codigoCancelamentoField;
            }
            set {
                this.codigoCancelamentoField = value;
            }
        }

        /// <remarks/>
        public string MotivoCancelamento {
            get {
                return this.motivoCancelamentoField;
            }
            set {
                this.motivoCancelamentoField = value;
            }
        }

        /// <remarks/>
        public string JustificativaCancelamento {
            get {
                return this.justificativaCancelamentoField;
            }
            set {
                this.justificativaCancelamentoField = value;
            }
        }
    }

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.agili.com.br/nfse_v_1.00.xsd")]
    public class tcDeclaracaoPrestacaoServico {
        private tcIdentificacaoPrestador identificacaoPrestadorField;
        private string nfseSubstituidaField;
        private tcRps rpsField;
        private tcDadosTomador dadosTomadorField;
        private tcDadosIntermediario dadosIntermediarioField;
        private tcDadosMaterialUsado dadosMaterialUsadoField;
        private tcRegimeEspecialTributacao regimeEspecialTributacaoField;
        private sbyte optanteSimplesNacionalField;
        private sbyte optanteMEISimeiField;
        private sbyte iSSQNRetidoField;
        private tcResponsavelISSQN responsavelISSQNField;
        private string codigoAtividadeEconomicaField;
        private string codigoCnaeAtividadeEconomicaField;
        private string itemLei116AtividadeEconomicaField;
        private tcExigibilidadeISSQN exigibilidadeISSQNField;
        private string beneficioProcessoField;
        private tcIdentificacaoMunicipioIncidencia municipioIncidenciaField;
        private decimal valorServicosField;
        private decimal valorDescontosField;
        private bool valorDescontosFieldSpecified;
        private decimal valorPisField;
        private bool valorPisFieldSpecified;
        private decimal valorCofinsField;
        private bool valorCofinsFieldSpecified;
        private decimal valorInssField;
        private bool valorInssFieldSpecified;
        private decimal valorIrrfField;
        private bool valorIrrfFieldSpecified;
        private decimal valorCsllField;
        private bool valorCsllFieldSpecified;
        private decimal valorOutrasRetencoesField;
        private bool valorOutrasRetencoesFieldSpecified;
        private decimal valorBaseCalculoISSQNField;
        private bool valorBaseCalculoISSQNFieldSpecified;
        private decimal aliquotaISSQNField;
        private bool aliquotaISSQNFieldSpecified;
        private decimal valorISSQNCalculadoField;
        private bool valorISSQNCalculadoFieldSpecified;
        private string tipoAbatimentoField;
        private decimal percAbatimentoField;
        private bool percAbatimentoFieldSpecified;
        private decimal valorISSQNRecolherField;
        private bool valorISSQNRecolherFieldSpecified;
        private decimal valorDeducaoConstCivilField;
        private bool valorDeducaoConstCivilFieldSpecified;
        private decimal valorLiquidoField;
        private string observacaoField;
        private string complementoField;
        private tcDadosServico[] listaServicoField;
        private tcDadosCartaCorrecao[] listaCartaCorrecaoField;
        private string versaoField;

        /// <remarks/>
        public tcIdentificacaoPrestador IdentificacaoPrestador {
            get {
                return this.identificacaoPrestadorField;
            }
            set {
                this.identificacaoPrestadorField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType = "nonNegativeInteger")]
        public string NfseSubstituida {
            get {
                return this.nfseSubstituidaField;
            }
            set {
                this.nfseSubstituidaField = value;
            }
        }

        /// <remarks/>
        public tcRps Rps {
            get {
                return this.rpsField;
            }
            set {
                this.rpsField = value;
            }
        }

        /// <remarks/>
        public tcDadosTomador DadosTomador {
            get {
                return this.dadosTomadorField;
            }
            set {
                this.dadosTomadorField = value;
            }
        }

        /// <remarks/>
        public tcDadosIntermediario DadosIntermediario {
            get {
                return this.dadosIntermediarioField;
            }
            set {
                this.dadosIntermediarioField = value;
            }
        }

        /// <remarks/>
        public tcDadosMaterialUsado DadosMaterialUsado {
            get {
                return this.dadosMaterialUsadoField;
            }
            set {
                this.dadosMaterialUsadoField = value;
            }
        }

        /// <remarks/>
        public tcRegimeEspecialTributacao RegimeEspecialTributacao {
            get {
                return this.regimeEspecialTributacaoField;
            }
            set {
                this.regimeEspecialTributacaoField = value;
            }
        }

        /// <remarks/>
        public sbyte OptanteSimplesNacional {
            get {
                return this.optanteSimplesNacionalField;
            }
            set {
                this.optanteSimplesNacionalField = value;
            }
        }

        /// <remarks/>
        public sbyte OptanteMEISimei {
            get {
                return this.optanteMEISimeiField;
            }
            set {
                this.optanteMEISimeiField = value;
            }
        }

        /// <remarks/>
        public sbyte ISSQNRetido {
            get {
                return this.iSSQNRetidoField;
            }
            set {
                this.iSSQNRetidoField = value;
            }
        }

        /// <remarks/>
        public tcResponsavelISSQN ResponsavelISSQN {
            get {
                return this.responsavelISSQNField;
            }
            set {
                this.responsavelISSQNField = value;
            }
        }

        /// <remarks/>
        public string CodigoAtividadeEconomica {
            get {
                return this.codigoAtividadeEconomicaField;
            }
            set {
                this.codigoAtividadeEconomicaField = value;
            }
        }

        /// <remarks/>
        public string CodigoCnaeAtividadeEconomica {
            get {
                return this.codigoCnaeAtividadeEconomicaField;
            }
            set {
                this.codigoCnaeAtividadeEconomicaField = value;
            }
        }

        /// <remarks/>
        public string ItemLei116AtividadeEconomica {
            get {
                return this.itemLei116AtividadeEconomicaField;
            }
            set {
                this.itemLei116AtividadeEconomicaField = value;
            }
        }

        /// <remarks/>
        public tcExigibilidadeISSQN ExigibilidadeISSQN {
            get {
                return this.exigibilidadeISSQNField;
            }
            set {
                this.exigibilidadeISSQNField = value;
            }
        }

        /// <remarks/>
        public string BeneficioProcesso {
            get {
                return this.beneficioProcessoField;
            }
            set {
                this.beneficioProcessoField = value;
            }
        }

        /// <remarks/>
        public tcIdentificacaoMunicipioIncidencia MunicipioIncidencia {
            get {
                return this.municipioIncidenciaField;
            }
            set {
                this.municipioIncidenciaField = value;
            }
        }

        /// <remarks/>
        public decimal ValorServicos {
            get {
                return this.valorServicosField;
            }
            set {
                this.valorServicosField = value;
            }
        }

        /// <remarks/>
        public decimal ValorDescontos {
            get {
                return this.valorDescontosField;
            }
            set {
                this.valorDescontosField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorDescontosSpecified {
            get {
                return this.valorDescontosFieldSpecified;
            }
            set {
                this.valorDescontosFieldSpecified = value;
            }
        }

        /// <remarks/>
        public decimal ValorPis {
            get {
                return this.valorPisField;
            }
            set {
                this.valorPisField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorPisSpecified {
            get {
                return this.valorPisFieldSpecified;
            }
            set {
                this.valorPisFieldSpecified = value;
            }
        }

        /// <remarks/>
        public decimal ValorCofins {
            get {
                return this.valorCofinsField;
            }
            set {
                this.valorCofinsField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorCofinsSpecified {
            get {
                return this.valorCofinsFieldSpecified;
            }
            set {
                this.valorCofinsFieldSpecified = value;
            }
        }

        /// <remarks/>
        public decimal ValorInss {
            get {
                return this.valorInssField;
            }
            set {
                this.valorInssField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorInssSpecified {
            get {
                return this.valorInssFieldSpecified;
            }
            set {
                this.valorInssFieldSpecified = value;
            }
        }

        /// <remarks/>
        public decimal ValorIrrf {
            get {
                return this.valorIrrfField;
            }
            set {
                this.valorIrrfField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorIrrfSpecified {
            get {
                return this.valorIrrfFieldSpecified;
            }
            set {
                this.valorIrrfFieldSpecified = value;
            }
        }

        /// <remarks/>
        public decimal ValorCsll {
            get {
                return this.valorCsllField;
            }
            set {
                this.valorCsllField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorCsllSpecified {
            get {
                return this.valorCsllFieldSpecified;
            }
            set {
                this.valorCsllFieldSpecified = value;
            }
        }

        /// <remarks/>
        public decimal ValorOutrasRetencoes {
            get {
                return this.valorOutrasRetencoesField;
            }
            set {
                this.valorOutrasRetencoesField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorOutrasRetencoesSpecified {
            get {
                return this.valorOutrasRetencoesFieldSpecified;
            }
            set {
                this.valorOutrasRetencoesFieldSpecified = value;
            }
        }

        /// <remarks/>
        public decimal ValorBaseCalculoISSQN {
            get {
                return this.valorBaseCalculoISSQNField;
            }
            set {
                this.valorBaseCalculoISSQNField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorBaseCalculoISSQNSpecified {
            get {
                return this.valorBaseCalculoISSQNFieldSpecified;
            }
            set {
                this.valorBaseCalculoISSQNFieldSpecified = value;
            }
        }

        /// <remarks/>
        public decimal AliquotaISSQN {
            get {
                return this.aliquotaISSQNField;
            }
            set {
                this.aliquotaISSQNField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool AliquotaISSQNSpecified {
            get {
                return this.aliquotaISSQNFieldSpecified;
            }
            set {
                this.aliquotaISSQNFieldSpecified = value;
            }
        }

        /// <remarks/>
        public decimal ValorISSQNCalculado {
            get {
                return this.valorISSQNCalculadoField;
            }
            set {
                this.valorISSQNCalculadoField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorISSQNCalculadoSpecified {
            get {
                return this.valorISSQNCalculadoFieldSpecified;
            }
            set {
                this.valorISSQNCalculadoFieldSpecified = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(DataType = "integer")]
        public string TipoAbatimento {
            get {
                return this.tipoAbatimentoField;
            }
            set {
                this.tipoAbatimentoField = value;
            }
        }

        /// <remarks/>
        public decimal PercAbatimento {
            get {
                return this.percAbatimentoField;
            }
            set {
                this.percAbatimentoField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool PercAbatimentoSpecified {
            get {
                return this.percAbatimentoFieldSpecified;
            }
            set {
                this.percAbatimentoFieldSpecified = value;
            }
        }

        /// <remarks/>
        public decimal ValorISSQNRecolher {
            get {
                return this.valorISSQNRecolherField;
            }
            set {
                this.valorISSQNRecolherField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorISSQNRecolherSpecified {
            get {
                return this.valorISSQNRecolherFieldSpecified;
            }
            set {
                this.valorISSQNRecolherFieldSpecified = value;
            }
        }

        /// <remarks/>
        public decimal ValorDeducaoConstCivil {
            get {
                return this.valorDeducaoConstCivilField;
            }
            set {
                this.valorDeducaoConstCivilField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool ValorDeducaoConstCivilSpecified {
            get {
                return this.valorDeducaoConstCivilFieldSpecified;
            }
            set {
                this.valorDeducaoConstCivilFieldSpecified = value;
            }
        }

        /// <remarks/>
        public decimal ValorLiquido {
            get {
                return this.valorLiquidoField;
            }
            set {
                this.valorLiquidoField = value;
            }
        }

        /// <remarks/>
        public string Observacao {
            get {
                return this.observacaoField;
            }
            set {
                this.observacaoField = value;
            }
        }

        /// <remarks/>
        public string Complemento {
            get {
                return this.complementoField;
            }
            set {
                this.complementoField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlArrayItemAttribute("DadosServico", IsNullable = false)]
        public tcDadosServico[] ListaServico {
            get {
                return this.listaServicoField;
            }
            set {
                this.listaServicoField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlArrayItemAttribute("DadosCartaCorrecao", IsNullable = false)]
        public tcDadosCartaCorrecao[] ListaCartaCorrecao {
            get {
                return this.listaCartaCorrecaoField;
            }
            set {
                this.listaCartaCorrecaoField = value;
            }
        }

        /// <remarks/>
        public string Versao {
            get {
                return this.versaoField;
            }
            set {
                this.versaoField = value;
            }
        }
    }
}
