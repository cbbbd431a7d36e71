namespace Jalritor.NF_e {
    /// <summary>
    ///   Uma classe de recurso de tipo de alta força para pesquisar cadeias de caracteres localizadas etc.
    /// </summary>
    // Esta classe foi gerada automaticamente pela classe StronglyTypedResourceBuilder
    // através de uma ferramenta como ResGen ou Visual Studio.
    // Para adicionar ou remover um associado, edite o arquivo .ResX e execute ResGen novamente
    // com a opção /str ou recrie o projeto do VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class SOAP_Envelopes {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal SOAP_Envelopes() {
        }
        
        /// <summary>
        ///   Retorna a instância de ResourceManager armazenada em cache usada por essa classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.NF_e.SOAP_Envelopes", typeof(SOAP_Envelopes).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Substitui a propriedade CurrentUICulture do thread atual para todas as
        ///   pesquisas de recursos que usam essa classe de recurso de tipo de alta força.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http:/www.w3......
        /// </summary>
        internal static string NFE_Cancelamento_4_00 {
            get {
                return ResourceManager.GetString("NFE_Cancelamento_4_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap12:Envelope
        ///xmlns:xsi=&quot;http://www.v...
        /// </summary>
        internal static string NFE_Distribuicao {
            get {
                return ResourceManager.GetString("NFE_Distribuicao", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap:Envelope xmlns:soap=&quot;http://www.w3.org/2003/0......
        /// </summary>
        internal static string NFE_Distribuicao_4_00 {
            get {
                return ResourceManager.GetString("NFE_Distribuicao_4_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http:/www.w3......
        /// </summary>
        internal static string NFe_Inutilizacao_v4_00 {
            get {
                return ResourceManager.GetString("NFe_Inutilizacao_v4_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap:Envelope
        ///xmlns:xsi=&quot;http://www.v...
        /// </summary>
        internal static string NFE_Inutirilizacao {
            get {
                return ResourceManager.GetString("NFE_Inutirilizacao", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://script.as.goa.ba......
        /// </summary>
        internal static string SOAP_Cancelamento {
            get {
                return ResourceManager.GetString("SOAP_Cancelamento", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://www.e......
        /// </summary>
        internal static string SOAP_Cancelamento_4_00 {
            get {
                return ResourceManager.GetString("SOAP_Cancelamento_4_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap12:Envelope xmlns:xsi=&quot;http://www.w3.org/2001/XMLSchema-in......
        /// </summary>
        internal static string SOAP_CartaCorrecao {
            get {
                return ResourceManager.GetString("SOAP_CartaCorrecao", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap:Envelope xmlns:soap=&quot;http://www.w3.org/2003/0......
        /// </summary>
        internal static string SOAP_CartaCorrecao_4_00 {
            get {
                return ResourceManager.GetString("SOAP_CartaCorrecao_4_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://www.e......
        /// </summary>
        internal static string SOAP_ConsultaCadastro_v3_10 {
            get {
                return ResourceManager.GetString("SOAP_ConsultaCadastro_v3_10", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap:Envelope xmlns:soap=&quot;http://www.w3.org/2003/0......
        /// </summary>
        internal static string SOAP_ConsultaCadastro_v4_00 {
            get {
                return ResourceManager.GetString("SOAP_ConsultaCadastro_v4_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap12:Envelope
        ///xmlns:xsi=&quot;http://www.v...
        /// </summary>
        internal static string SOAP_ConsultaReciboNFe {
            get {
                return ResourceManager.GetString("SOAP_ConsultaReciboNFe", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap:Envelope xmlns:soap=&quot;http://www.w3.org......
        /// </summary>
        internal static string SOAP_ConsultaReciboNFe_4_00 {
            get {
                return ResourceManager.GetString("SOAP_ConsultaReciboNFe_4_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap12:Envelope xmlns:xsi=&quot;http://www.w3.org/2001/XMLSchema-in......
        /// </summary>
        internal static string SOAP_ConsultaSituacaoNFE_3_10 {
            get {
                return ResourceManager.GetString("SOAP_ConsultaSituacaoNFE_3_10", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://www.s......
        /// </summary>
        internal static string SOAP_ConsultaSituacaoNFE_3_10_BA {
            get {
                return ResourceManager.GetString("SOAP_ConsultaSituacaoNFE_3_10_BA", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap:Envelope xmlns:soap=&quot;http://www.w3.org/2003/0......
        /// </summary>
        internal static string SOAP_ConsultaSituacaoNFe_v4_00 {
            get {
                return ResourceManager.GetString("SOAP_ConsultaSituacaoNFe_v4_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap12:Envelope xmlns:xsi=&quot;http://www.w3.org/2001/XMLSchema-in......
        /// </summary>
        internal static string SOAP_ConsultaStatusServico {
            get {
                return ResourceManager.GetString("SOAP_ConsultaStatusServico", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://www.s......
        /// </summary>
        internal static string SOAP_ConsultaStatusServico_BA {
            get {
                return ResourceManager.GetString("SOAP_ConsultaStatusServico_BA", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap:Envelope xmlns:soap=&quot;http://www.w3.org/2003/0......
        /// </summary>
        internal static string SOAP_ConsultaStatusServico_v4_00 {
            get {
                return ResourceManager.GetString("SOAP_ConsultaStatusServico_v4_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap12:Envelope xmlns:xsi=&quot;http://www.w3.org/2001/XMLSchema-in......
        /// </summary>
        internal static string SOAP_DownloadDFe {
            get {
                return ResourceManager.GetString("SOAP_DownloadDFe", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://www.s......
        /// </summary>
        internal static string SOAP_Inut_Numeracao_v3_10 {
            get {
                return ResourceManager.GetString("SOAP_Inut_Numeracao_v3_10", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://www.s......
        /// </summary>
        internal static string SOAP_Inut_Numeracao_v3_10_BA {
            get {
                return ResourceManager.GetString("SOAP_Inut_Numeracao_v3_10_BA", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap12:Envelope xmlns:xsi=&quot;http://www.w3.org/2001/XMLSchema-in......
        /// </summary>
        internal static string SOAP_Inutilizacao_v4_00 {
            get {
                return ResourceManager.GetString("SOAP_Inutilizacao_v4_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap12:Envelope xmlns:xsi=&quot;http://www.w3.org/2001/XMLSchema-in......
        /// </summary>
        internal static string SOAP_NFe_DownlaodNFe {
            get {
                return ResourceManager.GetString("SOAP_NFe_DownlaodNFe", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope
        ///xmlns:xsi=&quot;http://www.v...
        /// </summary>
        internal static string SOAP_RecepcaoEvento {
            get {
                return ResourceManager.GetString("SOAP_RecepcaoEvento", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap12:Envelope xmlns:xsi=&quot;http://www.w3.org/2001/XMLSchema-in......
        /// </summary>
        internal static string SOAP_RecepcaoEvento_v4_00 {
            get {
                return ResourceManager.GetString("SOAP_RecepcaoEvento_v4_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap:Envelope xmlns:soap=&quot;http://www.w3.org/2003/0......
        /// </summary>
        internal static string SOAP_Request_NFCeRecepcao_v4_00 {
            get {
                return ResourceManager.GetString("SOAP_Request_NFCeRecepcao_v4_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://www.e......
        /// </summary>
        internal static string SOAP_Request_NfCeRecepcao2_v3_10 {
            get {
                return ResourceManager.GetString("SOAP_Request_NfCeRecepcao2_v3_10", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soap:Envelope xmlns:soap=&quot;http://www.w3.org/2003/0......
        /// </summary>
        internal static string SOAP_Request_NfeRecepcao_v4_00 {
            get {
                return ResourceManager.GetString("SOAP_Request_NfeRecepcao_v4_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;soapenv:Envelope xmlns:soapenv=&quot;http://www.e......
        /// </summary>
        internal static string SOAP_Request_NfeRecepcao2_v3_10 {
            get {
                return ResourceManager.GetString("SOAP_Request_NfeRecepcao2_v3_10", resourceCulture);
            }
        }
    }
}
