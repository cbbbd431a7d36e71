namespace Jalritor.NFS_e.Ginfes_1_0.Serializacao
{

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.8.3928.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType = true, Namespace = "http://www.ginfes.com.br/cabecalho_v03.xsd")]
    [System.Xml.Serialization.XmlRootAttribute("cabecalho", Namespace = "http://www.ginfes.com.br/cabecalho_v03.xsd", IsNullable = false)]
    public class Cabecalho
    {
        private string versaoDadosField;

        private string versaoField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute(Form = System.Xml.Schema.XmlSchemaForm.Unqualified, DataType = "token")]
        public string versaoDados
        {
            get => this.versaoDadosField;
            set => this.versaoDadosField = value;
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlAttributeAttribute(DataType = "token")]
        public string versao
        {
            get => this.versaoField;
            set => this.versaoField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlRootAttribute("CancelarNfseResposta", Namespace = "http://www.ginfes.com.br/servico_cancelar_nfse_resposta_v03.xsd")]
    public class CancelarNfseResposta
    {
        private tcCancelamentoNfse cancelamentoField;

        private ListaMensagemRetorno listaMensagemRetornoField;


        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Cancelamento")]
        public tcCancelamentoNfse Cancelamento
        {
            get => this.cancelamentoField;
            set => this.cancelamentoField = value;
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ListaMensagemRetorno", Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
        public ListaMensagemRetorno ListaMensagemRetorno
        {
            get => this.listaMensagemRetornoField;
            set => this.listaMensagemRetornoField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlRootAttribute("ConsultarLoteRpsResposta", Namespace = "http://www.ginfes.com.br/servico_consultar_lote_rps_resposta_v03.xsd")]
    public class ConsultarLoteRpsResposta
    {
        private ConsultarLoteRpsRespostaListaNfse consultarLoteRpsRespostaListaNfseField;

        private ListaMensagemRetorno listaMensagemRetornoField;


        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ListaNfse")]
        public ConsultarLoteRpsRespostaListaNfse ListaNfse
        {
            get => this.consultarLoteRpsRespostaListaNfseField;
            set => this.consultarLoteRpsRespostaListaNfseField = value;
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ListaMensagemRetorno", Namespace = "")]
        public ListaMensagemRetorno ListaMensagemRetorno
        {
            get => this.listaMensagemRetornoField;
            set => this.listaMensagemRetornoField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlRootAttribute("ConsultarNfseRpsResposta", Namespace = "http://www.ginfes.com.br/servico_consultar_nfse_rps_resposta_v03.xsd")]
    public class ConsultarNfseRpsResposta
    {
        private tcCompNfse compNfseField;

        private ListaMensagemRetorno listaMensagemRetornoField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("CompNfse")]
        public tcCompNfse CompNfse
        {
            get => this.compNfseField;
            set => this.compNfseField = value;
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ListaMensagemRetorno", Namespace = "")]
        public ListaMensagemRetorno ListaMensagemRetorno
        {
            get => this.listaMensagemRetornoField;
            set => this.listaMensagemRetornoField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlRootAttribute("ConsultarNfseResposta", Namespace = "http://www.ginfes.com.br/servico_consultar_nfse_resposta_v03.xsd")]
    public class ConsultarNfseResposta
    {
        private ConsultarNfseRespostaListaNfse listaNfseField;

        private ListaMensagemRetorno listaMensagemRetornoField;


        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ListaNfse")]
        public ConsultarNfseRespostaListaNfse ListaNfse
        {
            get => this.listaNfseField;
            set => this.listaNfseField = value;
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ListaMensagemRetorno", Namespace = "")]
        public ListaMensagemRetorno ListaMensagemRetorno
        {
            get => this.listaMensagemRetornoField;
            set => this.listaMensagemRetornoField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlRootAttribute("ConsultarSituacaoLoteRpsResposta", Namespace = "http://www.ginfes.com.br/servico_consultar_situacao_lote_rps_resposta_v03.xsd")]
    public class ConsultarSituacaoLoteRpsResposta
    {
        private string numeroLoteField;

        private string situacaoLoteField;

        private ListaMensagemRetorno listaMensagemRetornoField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("NumeroLote", DataType = "nonNegativeInteger")]
        public string NumeroLote
        {
            get => this.numeroLoteField;
            set => this.numeroLoteField = value;
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Situacao")]
        public string Situacao
        {
            get => this.situacaoLoteField;
            set => this.situacaoLoteField = value;
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ListaMensagemRetorno", Namespace = "")]
        public ListaMensagemRetorno ListaMensagemRetorno
        {
            get => this.listaMensagemRetornoField;
            set => this.listaMensagemRetornoField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlRootAttribute("EnviarLoteRpsResposta", Namespace = "http://www.ginfes.com.br/servico_enviar_lote_rps_resposta_v03.xsd")]
    public class EnviarLoteRpsResposta
    {
        private System.Nullable<System.DateTime> dataRecebimentoField;

        private string numeroLoteField;

        private string protocoloField;

        private ListaMensagemRetorno listaMensagemRetornoField;


        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("DataRecebimento")]
        public System.Nullable<System.DateTime> DataRecebimento
        {
            get => this.dataRecebimentoField;
            set => this.dataRecebimentoField = value;
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("NumeroLote")]
        public string NumeroLote
        {
            get => this.numeroLoteField;
            set => this.numeroLoteField = value;
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Protocolo")]
        public string Protocolo
        {
            get => this.protocoloField;
            set => this.protocoloField = value;
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ListaMensagemRetorno", Namespace = "")]
        public ListaMensagemRetorno ListaMensagemRetorno
        {
            get => this.listaMensagemRetornoField;
            set => this.listaMensagemRetornoField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlRootAttribute("ListaMensagemRetorno", Namespace = "http://www.ginfes.com.br/tipos_v03.xsd", IsNullable = false)]
    public class ListaMensagemRetorno
    {
        private tcMensagemRetorno[] mensagemRetornoField;

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("MensagemRetorno", Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
        public tcMensagemRetorno[] MensagemRetorno
        {
            get => this.mensagemRetornoField;
            set => this.mensagemRetornoField = value;
        }
    }

    /// <remarks/>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
    public class tcMensagemRetorno
    {
        private string codigoField;

        private string mensagemField;

        private string correcaoField;


        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Codigo", Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
        public string Codigo
        {
            get => this.codigoField;
            set => this.codigoField = value;
        }

        /// <remarks/>

        [System.Xml.Serialization.XmlElementAttribute("Mensagem", Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]

        public string Mensagem
        {
            get => this.mensagemField;
            set => this.mensagemField = value;
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Correcao", Namespace = "http://www.ginfes.com.br/tipos_v03.xsd")]
        public string Correcao
        {
            get => this.correcaoField;
            set => this.correcaoField = value;
        }
    }
}
