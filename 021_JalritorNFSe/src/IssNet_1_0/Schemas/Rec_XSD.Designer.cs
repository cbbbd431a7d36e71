namespace Jalritor.NFS_e.IssNet_1_0.Schemas {
    
    
    /// <summary>
    ///   Uma classe de recurso fortemente tipada para pesquisar cadeias de caracteres localizadas etc.
    /// </summary>
    // Essa classe foi gerada automaticamente pela classe StronglyTypedResourceBuilder
    // através de uma ferramenta como ResGen ou Visual Studio.
    // Para acrescentar ou remover um associado, edite o arquivo .ResX e execute ResGen novamente
    // com a opção /str, ou recrie o projeto do VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Rec_XSD {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Rec_XSD() {
        }
        
        /// <summary>
        ///   Retorna a instância de ResourceManager armazenada em cache usada por essa classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.NFS_e.IssNet_1_0.Schemas.Rec_XSD", typeof(Rec_XSD).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Substitui a propriedade CurrentUICulture do thread atual para todas as
        ///   pesquisas de recursos que usam essa classe de recurso fortemente tipado.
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
        ///   Procura uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot;?&gt;
        ///&lt;xs:schema xmlns:ts=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/servico_cancelar_nfse_envio.xsd&quot; xmlns:tc=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:ds=&quot;http://www.w3.org/2000/09/xmldsig#&quot; targetNamespace=&quot;http://www.issnetonline.com.b [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string servico_cancelar_nfse_envio {
            get {
                return ResourceManager.GetString("servico_cancelar_nfse_envio", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Procura uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot;?&gt;
        ///&lt;xs:schema xmlns:ts=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/servico_consultar_lote_rps_envio.xsd&quot; xmlns:tc=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:ds=&quot;http://www.w3.org/2000/09/xmldsig#&quot; targetNamespace=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/serv [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string servico_consultar_lote_rps_envio {
            get {
                return ResourceManager.GetString("servico_consultar_lote_rps_envio", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Procura uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot;?&gt;
        ///&lt;xs:schema xmlns:ts=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/servico_consultar_nfse_rps_envio.xsd&quot; xmlns:tc=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:ds=&quot;http://www.w3.org/2000/09/xmldsig#&quot; targetNamespace=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/s [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string servico_consultar_nfse_rps_envio {
            get {
                return ResourceManager.GetString("servico_consultar_nfse_rps_envio", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Procura uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot;?&gt;
        ///&lt;xs:schema xmlns:ts=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/servico_consultar_situacao_lote_rps_envio.xsd&quot; xmlns:tc=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:ds=&quot;http://www.w3.org/2000/09/xmldsig#&quot; targetNamespace=&quot;http://www.issnetonline.com.br/webserviceabra [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string servico_consultar_situacao_lote_rps_envio {
            get {
                return ResourceManager.GetString("servico_consultar_situacao_lote_rps_envio", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Procura uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot;?&gt;
        ///&lt;xs:schema xmlns:ts=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/servico_enviar_lote_rps_envio.xsd&quot; xmlns:tc=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:ds=&quot;http://www.w3.org/2000/09/xmldsig#&quot; targetNamespace=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/servico_enviar_lote_rps [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string servico_enviar_lote_rps_envio {
            get {
                return ResourceManager.GetString("servico_enviar_lote_rps_envio", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Procura uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot;?&gt;
        ///&lt;xs:schema xmlns:ts=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd&quot; xmlns:tc=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd&quot; xmlns:tipos=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_simples.xsd&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:ds=&quot;http://www.w3.org/2000/09/xmldsig#&quot; targetNamespace=&quot;htt [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string tipos_complexos {
            get {
                return ResourceManager.GetString("tipos_complexos", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Procura uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot;?&gt;
        ///&lt;xs:schema xmlns:ts=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd&quot; xmlns:tc=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_complexos.xsd&quot; xmlns:tipos=&quot;http://www.issnetonline.com.br/webserviceabrasf/vsd/tipos_simples.xsd&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:ds=&quot;http://www.w3.org/2000/09/xmldsig#&quot; targetNamespace=&quot;htt [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string tipos_simples {
            get {
                return ResourceManager.GetString("tipos_simples", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Procura uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.w3.org/2000/09/xmldsig#&quot; version=&quot;0.1&quot; elementFormDefault=&quot;qualified&quot; xmlns=&quot;http://www.w3.org/2000/09/xmldsig#&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;&gt;
        ///
        ///&lt;!-- childType --&gt;
        ///&lt;xs:simpleType name=&quot;CryptoBinary&quot;&gt;
        ///   &lt;xs:restriction base=&quot;xs:base64Binary&quot; /&gt;
        ///&lt;/xs:simpleType&gt;
        ///
        ///&lt;!-- schemaChanges/schemaChange --&gt;
        ///&lt;xs:simpleType name=&quot;DigestValueType&quot;&gt;
        ///   &lt;xs:restriction base=&quot;xs:base64Binary&quot; /&gt;
        ///&lt;/xs:simpleType&gt;
        ///
        ///&lt;xs:element n [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string xmldsig_core_schema20020212 {
            get {
                return ResourceManager.GetString("xmldsig_core_schema20020212", resourceCulture);
            }
        }
    }
}
