namespace Jalritor.NFS_e.Agile_1_0.Schemas {
    /// <summary>
    ///   Uma classe de recurso fortemente tipada para pesquisar cadeias de caracteres localizadas etc.
    /// </summary>
    // StronglyTypedResourceBuilder gerou automaticamente esta classe
    // por meio de uma ferramenta como ResGen ou Visual Studio.
    // Para adicionar ou remover um associado, edite o arquivo .ResX e execute ResGen novamente
    // com a opção /str, ou recrie o projeto do VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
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
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.NFS_e.Agile_1_0.Schemas.Rec_XSD", typeof(Rec_XSD).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Substitui a propriedade CurrentUICulture do thread atual para todas as
        ///   pesquisas de recursos usando esta classe de recurso fortemente tipada.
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
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a 
        ///&lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot;?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.agili.com.br/nfse_v_1.00.xsd&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; elementFormDefault=&quot;qualified&quot; targetNamespace=&quot;http://www.agili.com.br/nfse_v_1.00.xsd&quot;&gt;
        ///  &lt;xs:include schemaLocation=&quot;nfse_tipos_v01.xsd&quot; /&gt;
        ///  &lt;!-- Gerar NFSE --&gt;
        ///  &lt;xs:element name=&quot;GerarNfseEnvio&quot;&gt;
        ///    &lt;xs:complexType&gt;
        ///      &lt;xs:all&gt;
        ///        &lt;xs:element name=&quot;Rps&quot; type=&quot;tcDeclaracaoPrestacaoServico&quot; /&gt;
        ///        &lt;xs:element minOccurs=&quot;0&quot; name=&quot;Numero&quot; nillable=&quot;true&quot; type=&quot;xs:int&quot; /&gt;
        ///      &lt;/xs:all&gt;
        ///    &lt;/xs:complexType&gt;
        ///  &lt;/xs:element&gt;
        ///  &lt;xs:element name=&quot;GerarNfseResposta&quot; type [o restante da cadeia de caracteres truncada]&quot;;.
        /// </summary>
        internal static string nfse {
            get {
                return ResourceManager.GetString("nfse", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot;?&gt;
        ///&lt;xsd:schema xmlns:ds=&quot;http://www.w3.org/2000/09/xmldsig#&quot; xmlns:xsd=&quot;http://www.w3.org/2001/XMLSchema&quot; elementFormDefault=&quot;qualified&quot; targetNamespace=&quot;http://www.w3.org/2000/09/xmldsig#&quot;&gt;
        ///  &lt;xsd:element name=&quot;Signature&quot; type=&quot;ds:SignatureType&quot;/&gt;
        ///  &lt;xsd:element name=&quot;SignatureValue&quot; type=&quot;ds:SignatureValueType&quot;/&gt;
        ///  &lt;xsd:element name=&quot;SignedInfo&quot; type=&quot;ds:SignedInfoType&quot;/&gt;
        ///  &lt;xsd:element name=&quot;DSAKeyValue&quot; type=&quot;ds:DSAKeyValueType&quot;/&gt;
        ///  &lt;xsd:element name=&quot;RSAKeyValue&quot; type=&quot;ds:RSAKeyValueType&quot;/&gt;
        ///  &lt;xsd:element name=&quot;CanonicalizationMethod&quot; type=&quot;ds: [o restante da cadeia de caracteres truncada]&quot;;.
        /// </summary>
        internal static string xmldsig_core_schema20020212 {
            get {
                return ResourceManager.GetString("xmldsig_core_schema20020212", resourceCulture);
            }
        }
    }
}
