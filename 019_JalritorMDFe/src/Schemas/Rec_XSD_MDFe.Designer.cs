namespace Jalritor.MDF_e.Schemas {
    /// <summary>
    ///   Uma classe de recurso de tipo de alta segurança, para pesquisar cadeias de caracteres localizadas etc.
    /// </summary>
    // Essa classe foi gerada automaticamente pela classe StronglyTypedResourceBuilder
    // através de uma ferramenta como ResGen ou Visual Studio.
    // Para adicionar ou remover um associado, edite o arquivo .ResX e execute ResGen novamente
    // com a opção /str ou recrie o projeto do VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Rec_XSD_MDFe {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Rec_XSD_MDFe() {
        }
        
        /// <summary>
        ///   Retorna a instância de ResourceManager armazenada em cache usada por essa classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.MDF_e.Schemas.Rec_XSD_MDFe", typeof(Rec_XSD_MDFe).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Substitui a propriedade CurrentUICulture do thread atual para todas as
        ///   pesquisas de recursos usando essa classe de recurso de tipo de alta segurança.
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
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;UTF-8&quot; standalone=&quot;no&quot; ?&gt;
        ///&lt;xsd:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xsd=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:ds=&quot;http://www.w3.org/2000/09/xmldsig#&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot;&gt;
        ///	&lt;xsd:import namespace=&quot;http://www.w3.org/2000/09/xmldsig#&quot; schemaLocation=&quot;xmldsig-core-schema_v1.01.xsd&quot;/&gt;
        ///	&lt;xsd:include schemaLocation=&quot;mdfeModalRodoviario_v3.00.xsd&quot;/&gt;
        ///	&lt;xsd:complexType nam [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string consMDFeNaoEnc_v3_00 {
            get {
                return ResourceManager.GetString("consMDFeNaoEnc_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;mdfeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TRetConsMDFeNaoEnc&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;tpAmb&quot; type=&quot;TAmb&quot;/&gt;
        ///			&lt;xs:element name=&quot;xServ&quot; type=&quot;TS10&quot; fixed=&quot;CONSULTAR MDF-e NÃO ENCERRADO&quot;/&gt;
        ///			&lt;xs: [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string consMDFeNaoEncTiposBasico_v3_00 {
            get {
                return ResourceManager.GetString("consMDFeNaoEncTiposBasico_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;UTF-8&quot; standalone=&quot;no&quot; ?&gt;
        ///&lt;xsd:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xsd=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:ds=&quot;http://www.w3.org/2000/09/xmldsig#&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot;&gt;
        ///	&lt;xsd:import namespace=&quot;http://www.w3.org/2000/09/xmldsig#&quot; schemaLocation=&quot;xmldsig-core-schema_v1.01.xsd&quot;/&gt;
        ///	&lt;xsd:include schemaLocation=&quot;mdfeModalRodoviario_v3.00.xsd&quot;/&gt;
        ///	&lt;xsd:complexType nam [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string consReciMDFe_v3_00 {
            get {
                return ResourceManager.GetString("consReciMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;UTF-8&quot;?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot; xmlns:ds=&quot;http://www.w3.org/2000/09/xmldsig#&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;mdfeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TConsReciMDFe&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;tpAmb&quot; type=&quot;TAmb&quot;/&gt;
        ///			&lt;xs:element name=&quot;nRec&quot; ty [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string consReciMDFeTiposBasico_v3_00 {
            get {
                return ResourceManager.GetString("consReciMDFeTiposBasico_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;UTF-8&quot; standalone=&quot;no&quot; ?&gt;
        ///&lt;xsd:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xsd=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:ds=&quot;http://www.w3.org/2000/09/xmldsig#&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot;&gt;
        ///	&lt;xsd:import namespace=&quot;http://www.w3.org/2000/09/xmldsig#&quot; schemaLocation=&quot;xmldsig-core-schema_v1.01.xsd&quot;/&gt;
        ///	&lt;xsd:include schemaLocation=&quot;mdfeModalRodoviario_v3.00.xsd&quot;/&gt;
        ///	&lt;xsd:complexType nam [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string consSitMDFe_v3_00 {
            get {
                return ResourceManager.GetString("consSitMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;mdfeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TRetConsSitMDFe&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;tpAmb&quot; type=&quot;TAmb&quot;/&gt;
        ///			&lt;xs:element name=&quot;xServ&quot; type=&quot;TS10&quot; fixed=&quot;CONSULTAR SITUAÇÃO&quot;/&gt;
        ///			&lt;xs:ele [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string consSitMDFeTiposBasico_v3_00 {
            get {
                return ResourceManager.GetString("consSitMDFeTiposBasico_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;UTF-8&quot; ?&gt;
        ///&lt;xsd:schema xmlns:xsd=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot;&gt;
        ///	&lt;xsd:include schemaLocation=&quot;mdfeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xsd:complexType name=&quot;TConsStatServ&quot;&gt;
        ///		&lt;xsd:sequence&gt;
        ///			&lt;xsd:element name=&quot;tpAmb&quot; type=&quot;TAmb&quot;/&gt;
        ///			&lt;xsd:element name=&quot;xServ&quot; type=&quot;TStatServ&quot; fixed=&quot;STATUS&quot;/&gt;
        ///		&lt;/xsd:seq [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string consStatServMDFe_v3_00 {
            get {
                return ResourceManager.GetString("consStatServMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;mdfeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TRetConsStatServMDFe&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;tpAmb&quot; type=&quot;TAmb&quot;/&gt;
        ///			&lt;xs:element name=&quot;xServ&quot; type=&quot;TS10&quot; fixed=&quot;STATUS&quot;/&gt;
        ///			&lt;xs:element name=&quot;verA [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string consStatServTiposBasico_v3_00 {
            get {
                return ResourceManager.GetString("consStatServTiposBasico_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;UTF-8&quot;?&gt;
        ///&lt;xs:schema xmlns:mdfe=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;mdfeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TDistMDFe&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;tpAmb&quot; type=&quot;TAmb&quot;/&gt;
        ///			&lt;xs:eleme [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string distMDFe_v3_00 {
            get {
                return ResourceManager.GetString("distMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;UTF-8&quot; standalone=&quot;no&quot; ?&gt;
        ///&lt;xsd:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xsd=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:ds=&quot;http://www.w3.org/2000/09/xmldsig#&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot;&gt;
        ///	&lt;xsd:import namespace=&quot;http://www.w3.org/2000/09/xmldsig#&quot; schemaLocation=&quot;xmldsig-core-schema_v1.01.xsd&quot;/&gt;
        ///	&lt;xsd:include schemaFile=&quot;mdfeModalRodoviario_v3.00.xsd&quot;/&gt;
        ///	&lt;xsd:complexType nam [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string enviMDFe_v3_00 {
            get {
                return ResourceManager.GetString("enviMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:complexType name=&quot;TCancMDFe&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;tpAmb&quot; type=&quot;TAmb&quot;/&gt;
        ///			&lt;xs:element name=&quot;xServ&quot; type=&quot;TS10&quot; fi [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string evCancMDFe_v3_00 {
            get {
                return ResourceManager.GetString("evCancMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:complexType name=&quot;TEncMDFe&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;tpAmb&quot; type=&quot;TAmb&quot;/&gt;
        ///			&lt;xs:element name=&quot;xServ&quot; type=&quot;TS10&quot; fixe [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string evEncMDFe_v3_00 {
            get {
                return ResourceManager.GetString("evEncMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;eventoMDFeModalRodoviario_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:include schemaLocation=&quot;eventoMDFeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType nam [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string eventoMDFe_v3_00 {
            get {
                return ResourceManager.GetString("eventoMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;tiposGeralMDFe_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TEvento&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;infEvento&quot; type=&quot;TEvento.infEvento&quot; /&gt;
        ///			[o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string eventoMDFeTiposBasico_v3_00 {
            get {
                return ResourceManager.GetString("eventoMDFeTiposBasico_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:complexType name=&quot;TEvIncCondutorMDFe&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;tpAmb&quot; type=&quot;TAmb&quot;/&gt;
        ///			&lt;xs:element name=&quot;xServ&quot; type=&quot;TS10&quot; fix [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string evIncCondutorMDFe_v3_00 {
            get {
                return ResourceManager.GetString("evIncCondutorMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;UTF-8&quot; ?&gt;
        ///&lt;xsd:schema xmlns:xsd=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot;&gt;
        ///	&lt;xsd:include schemaLocation=&quot;tiposGeralMDFe_v3.00.xsd&quot;/&gt;
        ///	&lt;xsd:include schemaLocation=&quot;mdfeModalRodoviario_v3.00.xsd&quot;/&gt;
        ///	&lt;xsd:comple [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string leiauteDistMDFe_v3_00 {
            get {
                return ResourceManager.GetString("leiauteDistMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;UTF-8&quot; standalone=&quot;no&quot; ?&gt;
        ///&lt;xsd:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xsd=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:ds=&quot;http://www.w3.org/2000/09/xmldsig#&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot;&gt;
        ///	&lt;xsd:import namespace=&quot;http://www.w3.org/2000/09/xmldsig#&quot; schemaLocation=&quot;xmldsig-core-schema_v1.01.xsd&quot;/&gt;
        ///	&lt;xsd:include schemaLocation=&quot;mdfeModalRodoviario_v3.00.xsd&quot;/&gt;
        ///	&lt;xsd:complexType nam [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string mdfe_v3_00 {
            get {
                return ResourceManager.GetString("mdfe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;UTF-8&quot; standalone=&quot;no&quot; ?&gt;
        ///&lt;xsd:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xsd=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:ds=&quot;http://www.w3.org/2000/09/xmldsig#&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot;&gt;
        ///	&lt;xsd:import namespace=&quot;http://www.w3.org/2000/09/xmldsig#&quot; schemaLocation=&quot;xmldsig-core-schema_v1.01.xsd&quot;/&gt;
        ///	&lt;xsd:include schemaLocation=&quot;mdfeModalRodoviario_v3.00.xsd&quot;/&gt;
        ///	&lt;xsd:complexType nam [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string mdfeConsultaDFe_v3_00 {
            get {
                return ResourceManager.GetString("mdfeConsultaDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;tiposGeralMDFe_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TModalAereo&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;nac&quot; type=&quot;TModalAereo.nac&quot;&gt;
        ///				&lt;xs:annotation&gt;
        ///					&lt;xs:documentation&gt;Nacionalidade da ae [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string mdfeConsultaDFeTiposBasico_v3_00 {
            get {
                return ResourceManager.GetString("mdfeConsultaDFeTiposBasico_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;tiposGeralMDFe_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TModalAereo&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;nac&quot; type=&quot;TModalAereo.nac&quot;&gt;
        ///				&lt;xs:annotation&gt;
        ///					&lt;xs:documentation&gt;Nacionalidade da ae [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string mdfeModalAereo_v3_00 {
            get {
                return ResourceManager.GetString("mdfeModalAereo_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;tiposGeralMDFe_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TModalAquaviario&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;irin&quot; type=&quot;TIdEmbarc&quot;/&gt;
        ///			&lt;xs:[o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string mdfeModalAquaviario_v3_00 {
            get {
                return ResourceManager.GetString("mdfeModalAquaviario_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;UTF-8&quot; ?&gt;
        ///&lt;xs:schema xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:mdfe=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;tiposGeralMDFe_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TModalFerroviario&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;trem&quot; type=&quot;TMOD [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string mdfeModalFerroviario_v3_00 {
            get {
                return ResourceManager.GetString("mdfeModalFerroviario_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;UTF-8&quot; ?&gt;
        ///&lt;xsd:schema xmlns:xsd=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot;&gt;
        ///	&lt;xsd:include schemaLocation=&quot;tiposGeralMDFe_v3.00.xsd&quot;/&gt;
        ///	&lt;xsd:complexType name=&quot;infModalRodoviario&quot;&gt;
        ///		&lt;xsd:sequence&gt;
        ///			&lt;xsd:element name=&quot;RNTRC&quot; type=&quot;TRNTRC&quot;/&gt;
        ///			&lt;xsd:elemen [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string mdfeModalRodoviario_v3_00 {
            get {
                return ResourceManager.GetString("mdfeModalRodoviario_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;tiposGeralMDFe_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TMDFe&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;infMDFe&quot; type=&quot;TMDFe.infMDFe&quot; /&gt;
        ///			[o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string mdfeTiposBasico_v3_00 {
            get {
                return ResourceManager.GetString("mdfeTiposBasico_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;eventoMDFeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TProcEvento&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;eventoMDFe&quot; type=&quot;TEvento&quot; /&gt;
        ///			&lt;xs:element name=&quot;re [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string procEventoMDFe_v3_00 {
            get {
                return ResourceManager.GetString("procEventoMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns:ns1=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;mdfeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TProcMDFe&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;MDFe&quot; type=&quot;TMDFe&quot;/&gt;
        ///			&lt;xs:eleme [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string procMDFe_v3_00 {
            get {
                return ResourceManager.GetString("procMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;1.00&quot;&gt;
        ///	&lt;xs:complexType name=&quot;TRetMDFeNaoEnc&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;tpAmb&quot; type=&quot;TAmb&quot;/&gt;
        ///			&lt;xs:element name=&quot;xMotivo&quot; t [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string retConsMDFeNaoEnc_v1_00 {
            get {
                return ResourceManager.GetString("retConsMDFeNaoEnc_v1_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;mdfeConsultaDFeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TRetMDFeNaoEnc&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;tpAmb&quot; type=&quot;TAmb&quot;/&gt;
        ///			&lt;xs:eleme [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string retConsMDFeNaoEnc_v3_00 {
            get {
                return ResourceManager.GetString("retConsMDFeNaoEnc_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;mdfeTiposBasico_v3.00.xsd&quot; /&gt;
        ///	&lt;xs:complexType name=&quot;TRetConsReciMDFe&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;tpAmb&quot; type=&quot;TAmb&quot; /&gt;
        ///			&lt;xs:element name=&quot;v [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string retConsReciMDFe_v3_00 {
            get {
                return ResourceManager.GetString("retConsReciMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;mdfeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TRetConsSitMDFe&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;tpAmb&quot; type=&quot;TAmb&quot;/&gt;
        ///			&lt;xs:element name=&quot;xServ&quot; type=&quot;TS10&quot; fixed=&quot;CONSULTAR SITUAÇÃO&quot;/&gt;
        ///			&lt;xs:ele [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string retConsSitMDFe_v3_00 {
            get {
                return ResourceManager.GetString("retConsSitMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;mdfeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TRetConsStatServMDFe&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;tpAmb&quot; type=&quot;TAmb&quot;/&gt;
        ///			&lt;xs:element name=&quot;xServ&quot; type=&quot;TS10&quot; fixed=&quot;STATUS&quot;/&gt;
        ///			&lt;xs:element name=&quot;verA [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string retConsStatServMDFe_v3_00 {
            get {
                return ResourceManager.GetString("retConsStatServMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; xmlns:xml=&quot;http://www.w3.org/XML/1998/namespace&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;mdfeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TRetDistMDFe&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:elemen [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string retDistMDFe_v3_00 {
            get {
                return ResourceManager.GetString("retDistMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;mdfeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TRetEnviMDFe&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;tpAmb&quot; type=&quot;TAmb&quot;/&gt;
        ///			&lt;xs:element nam [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string retEnviMDFe_v3_00 {
            get {
                return ResourceManager.GetString("retEnviMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;eventoMDFeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TRetEnvEvento&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;idLote&quot; type=&quot;TIdLot [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string retEventoMDFe_v3_00 {
            get {
                return ResourceManager.GetString("retEventoMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;UTF-8&quot;?&gt;
        ///&lt;xs:schema xmlns:ns1=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;mdfeConsultaDFeTiposBasico_v3.00.xsd&quot;/&gt;
        ///	&lt;xs:complexType name=&quot;TRetMDFeConsultaDFe&quot;&gt;
        ///		&lt;xs:sequence&gt;
        ///			&lt;xs:element name=&quot;tpAmb&quot; type [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string retMDFeConsultaDFe_v3_00 {
            get {
                return ResourceManager.GetString("retMDFeConsultaDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot; ?&gt;
        ///&lt;xs:schema xmlns=&quot;http://www.portalfiscal.inf.br/mdfe&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot; targetNamespace=&quot;http://www.portalfiscal.inf.br/mdfe&quot; elementFormDefault=&quot;qualified&quot; version=&quot;3.00&quot;&gt;
        ///	&lt;xs:include schemaLocation=&quot;xmldsig-core-schema_v1.01.xsd&quot;/&gt;
        ///	&lt;xs:simpleType name=&quot;TUf&quot;&gt;
        ///		&lt;xs:restriction base=&quot;xs:string&quot;&gt;
        ///			&lt;xs:enumeration value=&quot;AC&quot;/&gt;
        ///			&lt;xs:enumera [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string tiposGeralMDFe_v3_00 {
            get {
                return ResourceManager.GetString("tiposGeralMDFe_v3_00", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;UTF-8&quot;?&gt;
        ///&lt;xs [o restante da string foi truncado]&quot;;.
        /// </summary>
        internal static string xmldsig_core_schema_v1_01 {
            get {
                return ResourceManager.GetString("xmldsig_core_schema_v1_01", resourceCulture);
            }
        }
    }
}
