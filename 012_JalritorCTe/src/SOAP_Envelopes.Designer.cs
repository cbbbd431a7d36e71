namespace Jalritor.CT_e {
    /// <summary>
    ///   Uma classe de recurso de tipo de exemplo fortemente tipado.
    /// </summary>
    // Esta classe foi gerada automaticamente pela classe StronglyTypedResourceBuilder.
    // através de uma ferramenta como ResGen ou Visual Studio.
    // Para acrescentar ou remover um associado, edite o arquivo .ResX e execute ResGen novamente.
    // com a opção /str, ou recrie o projeto do VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public class SOAP_Envelopes {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal SOAP_Envelopes() {
        }
        
        /// <summary>
        ///   Retorna a instância de ResourceManager armazenada em cache usada por essa classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.CT_e.SOAP_Envelopes", typeof(SOAP_Envelopes).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Substitui a propriedade CurrentUICulture do thread atual para todas as
        ///   pesquisas de recursos que usam essa classe de recurso de tipo fortemente tipado.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://schemas.xmlsoap.org/soap/envelope/&quot; xmlns:ws=&quot;http://ws.cte.fiorilli.com.br&quot;&gt;
        ///   &lt;soapenv:Header/&gt;
        ///   &lt;soapenv:Body&gt;
        ///      &lt;ws:cteCancelamentoCT2&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cteCabecMsg&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteCancelCTMsg&gt;&lt;![CDATA[[SOLICITACAO]]]&gt;&lt;/cteCancelCTMsg&gt;
        ///      &lt;/ws:cteCancelamentoCT2&gt;
        ///   &lt;/soapenv:Body&gt;
        ///&lt;/soapenv:Envelope&gt; .
        /// </summary>
        public static string CTE_Cancelamento {
            get {
                return ResourceManager.GetString("CTE_Cancelamento", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://schemas.xmlsoap.org/soap/envelope/&quot; xmlns:ws=&quot;http://ws.cte.fiorilli.com.br&quot;&gt;
        ///   &lt;soapenv:Header/&gt;
        ///   &lt;soapenv:Body&gt;
        ///      &lt;ws:cteInutilizaCTCabecMsg&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cteCabecMsg&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteDadosMsg xmlns:ns2=&quot;http://www.portalfiscal.inf.br/cte&quot;&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cteDadosMsg&gt;
        ///      &lt;/ws:cteInutilizaCTCabecMsg&gt;
        ///   &lt;/soapenv:Body&gt;
        ///&lt;/soapenv:Envelope&gt; .
        /// </summary>
        public static string CTE_Inutilizacao {
            get {
                return ResourceManager.GetString("CTE_Inutilizacao", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap:Envelope xmlns:soap=&quot;http://www.w3.org/2003/05/soap-envelope&quot; xmlns:cte=&quot;http://www.portalfiscal.inf.br/cte/wsdl/CteConsulta&quot;&gt;
        ///    &lt;soap:Header&gt;
        ///        &lt;cte:cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cte:cteCabecMsg&gt;
        ///    &lt;/soap:Header&gt;
        ///    &lt;soap:Body&gt;
        ///        &lt;cte:cteDadosMsg&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cte:cteDadosMsg&gt;
        ///    &lt;/soap:Body&gt;
        ///&lt;/soap:Envelope&gt; .
        /// </summary>
        public static string CTeConsultaV4 {
            get {
                return ResourceManager.GetString("CTeConsultaV4", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap:Envelope xmlns:soap=&quot;http://www.w3.org/2003/05/soap-envelope&quot; xmlns:cte=&quot;http://www.portalfiscal.inf.br/cte/wsdl/CteRecepcaoEvento&quot;&gt;
        ///    &lt;soap:Header/&gt;
        ///    &lt;soap:Body&gt;
        ///        &lt;cte:cteDadosMsg&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cte:cteDadosMsg&gt;
        ///    &lt;/soap:Body&gt;
        ///&lt;/soap:Envelope&gt; .
        /// </summary>
        public static string CTeRecepcaoEventoV4 {
            get {
                return ResourceManager.GetString("CTeRecepcaoEventoV4", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap:Envelope xmlns:soap=&quot;http://www.w3.org/2003/05/soap-envelope&quot; xmlns:cte=&quot;http://www.portalfiscal.inf.br/cte/wsdl/CteRecepcao&quot;&gt;
        ///    &lt;soap:Header&gt;
        ///        &lt;cte:cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cte:cteCabecMsg&gt;
        ///    &lt;/soap:Header&gt;
        ///    &lt;soap:Body&gt;
        ///        &lt;cte:cteDadosMsg&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cte:cteDadosMsg&gt;
        ///    &lt;/soap:Body&gt;
        ///&lt;/soap:Envelope&gt; .
        /// </summary>
        public static string CTeRecepcaoOSV4 {
            get {
                return ResourceManager.GetString("CTeRecepcaoOSV4", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap:Envelope xmlns:soap=&quot;http://www.w3.org/2003/05/soap-envelope&quot; xmlns:cte=&quot;http://www.portalfiscal.inf.br/cte/wsdl/CteRecepcaoSinc&quot;&gt;
        ///    &lt;soap:Header&gt;
        ///        &lt;cte:cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cte:cteCabecMsg&gt;
        ///    &lt;/soap:Header&gt;
        ///    &lt;soap:Body&gt;
        ///        &lt;cte:cteDadosMsg&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cte:cteDadosMsg&gt;
        ///    &lt;/soap:Body&gt;
        ///&lt;/soap:Envelope&gt; .
        /// </summary>
        public static string CTeRecepcaoSincV4 {
            get {
                return ResourceManager.GetString("CTeRecepcaoSincV4", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap:Envelope xmlns:soap=&quot;http://www.w3.org/2003/05/soap-envelope&quot; xmlns:cte=&quot;http://www.portalfiscal.inf.br/cte/wsdl/CteStatusServico&quot;&gt;
        ///    &lt;soap:Header/&gt;
        ///    &lt;soap:Body&gt;
        ///        &lt;cte:cteDadosMsg&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cte:cteDadosMsg&gt;
        ///    &lt;/soap:Body&gt;
        ///&lt;/soap:Envelope&gt; .
        /// </summary>
        public static string CTeStatusServicoV4 {
            get {
                return ResourceManager.GetString("CTeStatusServicoV4", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Header/&gt;
        ///&lt;soapenv:Body&gt;
        ///      &lt;cteCancelamentoCT xmlns=&quot;http://www.portalfiscal.inf.br/cte/wsdl/CteCancelamento&quot;&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cteCabecMsg&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteCancelCTMsg&gt;&lt;![CDATA[[SOLICITACAO]]]&gt;&lt;/cteCancelCTMsg&gt;
        ///      &lt;/cteCancelamentoCT&gt;
        ///   &lt;/soapenv:Body&gt;
        ///&lt;/soapenv:Envelope&gt; .
        /// </summary>
        public static string SOAP_Cancelamento {
            get {
                return ResourceManager.GetString("SOAP_Cancelamento", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Header/&gt;
        ///&lt;soapenv:Body&gt;
        ///      &lt;cteCCeCT2 xmlns=&quot;http://www.portalfiscal.inf.br/cte/wsdl/CteRecepcaoEvento&quot;&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cteCabecMsg&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteDadosMsg&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cteDadosMsg&gt;
        ///      &lt;/cteCCeCT2&gt;
        ///   &lt;/soapenv:Body&gt;
        ///&lt;/soapenv:Envelope&gt; .
        /// </summary>
        public static string SOAP_CartaCorrecao {
            get {
                return ResourceManager.GetString("SOAP_CartaCorrecao", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://schemas.xmlsoap.org/soap/envelope/&quot; xmlns:ws=&quot;http://ws.cte.fiorilli.com.br&quot;&gt;
        ///   &lt;soapenv:Header/&gt;
        ///   &lt;soapenv:Body&gt;
        ///      &lt;ws:cteRetRecepCTV2&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cteCabecMsg&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteRetConsReciCTMsg&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cteRetConsReciCTMsg&gt;
        ///      &lt;/ws:cteRetRecepCTV2&gt;
        ///   &lt;/soapenv:Body&gt;
        ///&lt;/soapenv:Envelope&gt; .
        /// </summary>
        public static string SOAP_ConsultaRecibo {
            get {
                return ResourceManager.GetString("SOAP_ConsultaRecibo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://schemas.xmlsoap.org/soap/envelope/&quot; xmlns:ws=&quot;http://ws.cte.fiorilli.com.br&quot;&gt;
        ///   &lt;soapenv:Header/&gt;
        ///   &lt;soapenv:Body&gt;
        ///      &lt;ws:cteConsultaCTV2&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cteCabecMsg&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteConsultaCTMsg&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cteConsultaCTMsg&gt;
        ///      &lt;/ws:cteConsultaCTV2&gt;
        ///   &lt;/soapenv:Body&gt;
        ///&lt;/soapenv:Envelope&gt; .
        /// </summary>
        public static string SOAP_ConsultaSituacao {
            get {
                return ResourceManager.GetString("SOAP_ConsultaSituacao", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://schemas.xmlsoap.org/soap/envelope/&quot; xmlns:ws=&quot;http://ws.cte.fiorilli.com.br&quot;&gt;
        ///   &lt;soapenv:Header/&gt;
        ///   &lt;soapenv:Body&gt;
        ///      &lt;ws:cteConsultaStatusServicoCT2&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cteCabecMsg&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteConsStatusCtMsg&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cteConsStatusCtMsg&gt;
        ///      &lt;/ws:cteConsultaStatusServicoCT2&gt;
        ///   &lt;/soapenv:Body&gt;
        ///&lt;/soapenv:Envelope&gt; .
        /// </summary>
        public static string SOAP_ConsultaStatusServico {
            get {
                return ResourceManager.GetString("SOAP_ConsultaStatusServico", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://schemas.xmlsoap.org/soap/envelope/&quot; xmlns:ws=&quot;http://ws.cte.fiorilli.com.br&quot; xmlns:xsd=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:xsi=&quot;http://www.w3.org/2001/XMLSchema-instance&quot;&gt;
        ///   &lt;soapenv:Header/&gt;
        ///   &lt;soapenv:Body&gt;
        ///      &lt;ws:cteDistDFeInteresse&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cteCabecMsg&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteDadosMsg xmlns:ns2=&quot;http://www.portalfiscal.inf.br/cte&quot;&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cteDadosMsg&gt;
        ///      &lt;/ws:cteDistDFeInteresse&gt;
        ///   &lt;/soapenv:Body&gt;
        ///&lt;/soapenv:Envelope&gt; .
        /// </summary>
        public static string SOAP_Distribuicao {
            get {
                return ResourceManager.GetString("SOAP_Distribuicao", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://schemas.xmlsoap.org/soap/envelope/&quot; xmlns:ws=&quot;http://ws.cte.fiorilli.com.br&quot; xmlns:xsd=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:xsi=&quot;http://www.w3.org/2001/XMLSchema-instance&quot;&gt;
        ///   &lt;soapenv:Header/&gt;
        ///   &lt;soapenv:Body&gt;
        ///      &lt;ws:cteDistDFeInteresse&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cteCabecMsg&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteDadosMsg&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cteDadosMsg&gt;
        ///      &lt;/ws:cteDistDFeInteresse&gt;
        ///   &lt;/soapenv:Body&gt;
        ///&lt;/soapenv:Envelope&gt; .
        /// </summary>
        public static string SOAP_DistribuicaoOS {
            get {
                return ResourceManager.GetString("SOAP_DistribuicaoOS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://schemas.xmlsoap.org/soap/envelope/&quot; xmlns:ws=&quot;http://ws.cte.fiorilli.com.br&quot;&gt;
        ///  &lt;soapenv:Header/&gt;
        ///  &lt;soapenv:Body&gt;
        ///     &lt;ws:cteDownloadCTe&gt;
        ///        &lt;!--Optional:--&gt;
        ///        &lt;cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cteCabecMsg&gt;
        ///        &lt;!--Optional:--&gt;
        ///        &lt;cteDownloadCTeMsg&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cteDownloadCTeMsg&gt;
        ///     &lt;/ws:cteDownloadCTe&gt;
        ///  &lt;/soapenv:Body&gt;
        ///&lt;/soapenv:Envelope&gt; .
        /// </summary>
        public static string SOAP_DownloadDFe {
            get {
                return ResourceManager.GetString("SOAP_DownloadDFe", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://schemas.xmlsoap.org/soap/envelope/&quot; xmlns:ws=&quot;http://ws.cte.fiorilli.com.br&quot;&gt;
        ///   &lt;soapenv:Header/&gt;
        ///   &lt;soapenv:Body&gt;
        ///      &lt;ws:cteInutilizaCT2&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cteCabecMsg&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteDadosMsg&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cteDadosMsg&gt;
        ///      &lt;/ws:cteInutilizaCT2&gt;
        ///   &lt;/soapenv:Body&gt;
        ///&lt;/soapenv:Envelope&gt; .
        /// </summary>
        public static string SOAP_Inutilizacao {
            get {
                return ResourceManager.GetString("SOAP_Inutilizacao", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://schemas.xmlsoap.org/soap/envelope/&quot; xmlns:ws=&quot;http://ws.cte.fiorilli.com.br&quot; xmlns:xsd=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:xsi=&quot;http://www.w3.org/2001/XMLSchema-instance&quot;&gt;
        ///   &lt;soapenv:Header/&gt;
        ///   &lt;soapenv:Body&gt;
        ///      &lt;ws:cteDistDFeInteresse&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cteCabecMsg&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteDadosMsg xmlns:ns2=&quot;http://www.portalfiscal.inf.br/cte&quot;&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cteDadosMsg&gt;
        ///      &lt;/ws:cteDistDFeInteresse&gt;
        ///   &lt;/soapenv:Body&gt;
        ///&lt;/soapenv:Envelope&gt; .
        /// </summary>
        public static string SOAP_PrestacaoServicoDesacordo {
            get {
                return ResourceManager.GetString("SOAP_PrestacaoServicoDesacordo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada do envelope de distribuição da prestação de serviço em desacordo.
        /// </summary>
        public static string SOAP_PrestacaoServicoDesacordoDistribuicao {
            get {
                return ResourceManager.GetString("SOAP_PrestacaoServicoDesacordoDistribuicao", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://schemas.xmlsoap.org/soap/envelope/&quot; xmlns:ws=&quot;http://ws.cte.fiorilli.com.br&quot;&gt;
        ///   &lt;soapenv:Header/&gt;
        ///   &lt;soapenv:Body&gt;
        ///      &lt;ws:cteRecepcaoLoteCT&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cteCabecMsg&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteDadosMsg&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cteDadosMsg&gt;
        ///      &lt;/ws:cteRecepcaoLoteCT&gt;
        ///   &lt;/soapenv:Body&gt;
        ///&lt;/soapenv:Envelope&gt; .
        /// </summary>
        public static string SOAP_Recepcao {
            get {
                return ResourceManager.GetString("SOAP_Recepcao", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://schemas.xmlsoap.org/soap/envelope/&quot; xmlns:ws=&quot;http://ws.cte.fiorilli.com.br&quot;&gt;
        ///   &lt;soapenv:Header/&gt;
        ///   &lt;soapenv:Body&gt;
        ///      &lt;ws:cteRecepcaoOS&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteCabecMsg&gt;&lt;![CDATA[[CABECALHO]]]&gt;&lt;/cteCabecMsg&gt;
        ///         &lt;!--Optional:--&gt;
        ///         &lt;cteDadosMsg&gt;&lt;![CDATA[[solicitacao]]]&gt;&lt;/cteDadosMsg&gt;
        ///      &lt;/ws:cteRecepcaoOS&gt;
        ///   &lt;/soapenv:Body&gt;
        ///&lt;/soapenv:Envelope&gt; .
        /// </summary>
        public static string SOAP_RecepcaoOS {
            get {
                return ResourceManager.GetString("SOAP_RecepcaoOS", resourceCulture);
            }
        }
    }
}
