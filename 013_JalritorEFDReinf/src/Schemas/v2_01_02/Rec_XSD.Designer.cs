namespace Jalritor.EFDReinf.Schemas.v2_01_02 {
    /// <summary>
    ///   Uma classe de recurso fortemente tipados, para pesquisar cadeias de caracteres localizadas etc.
    /// </summary>
    // Essa classe foi gerada automaticamente pela classe StronglyTypedResourceBuilder
    // através de uma ferramenta como ResGen ou Visual Studio.
    // Para adicionar ou remover um associado, edite o arquivo .ResX e execute ResGen novamente
    // com a opção /str ou recrie o projeto VS.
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
        ///   Retorna a instância de ResourceManager armazenada em cache usado por essa classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.EFDReinf.Schemas.v2_01_02.Rec_XSD", typeof(Rec_XSD).Assembly);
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
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtInfoContribuinte/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attrib [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_1000_evtInfoContribuinte_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_1000_evtInfoContribuinte_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evt1050TabLig/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evt1050TabLig/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;una [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_1050_evt1050TabLig_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_1050_evt1050TabLig_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtTabProcesso/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtTabProcesso/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;unq [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_1070_evtTabProcesso_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_1070_evtTabProcesso_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtTomadorServicos/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtTomadorServicos/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;unqua [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_2010_evtTomadorServicos_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_2010_evtTomadorServicos_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtPrestadorServicos/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtPrestadorServicos/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;unqua [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_2020_evtPrestadorServicos_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_2020_evtPrestadorServicos_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtRecursoRecebidoAssociacao/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtRecursoRecebidoAssociacao/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;u [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_2030_evtRecursoRecebidoAssociacao_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_2030_evtRecursoRecebidoAssociacao_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtRecursoRepassadoAssociacao/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtRecursoRepassadoAssociacao/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;u [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_2040_evtRecursoRepassadoAssociacao_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_2040_evtRecursoRepassadoAssociacao_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtInfoProdRural/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtInfoProdRural/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;unqua [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_2050_evtInfoProdRural_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_2050_evtInfoProdRural_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evt2055AquisicaoProdRural/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evt2055AquisicaoProdRural/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;u [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_2055_evt2055AquisicaoProdRural_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_2055_evt2055AquisicaoProdRural_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtInfoCPRB/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtInfoCPRB/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;unqua [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_2060_evtInfoCPRB_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_2060_evtInfoCPRB_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtReabreEvPer/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtReabreEvPer/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;unqual [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_2098_evtReabreEvPer_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_2098_evtReabreEvPer_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtFechamento/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtFechamento/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;unqualifi [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_2099_evtFechamento_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_2099_evtFechamento_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtEspDesportivo/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtEspDesportivo/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;unqual [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_3010_evtEspDesportivo_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_3010_evtEspDesportivo_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evt4010PagtoBeneficiarioPF/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evt4010PagtoBeneficiarioPF/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;u [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_4010_evt4010PagtoBeneficiarioPF_v2_01_02_C {
            get {
                return ResourceManager.GetString("R_4010_evt4010PagtoBeneficiarioPF_v2_01_02_C", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evt4020PagtoBeneficiarioPJ/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evt4020PagtoBeneficiarioPJ/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;un [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_4020_evt4020PagtoBeneficiarioPJ_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_4020_evt4020PagtoBeneficiarioPJ_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evt4040PagtoBenefNaoIdentificado/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evt4040PagtoBenefNaoIdentificado/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;u [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_4040_evt4040PagtoBenefNaoIdentificado_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_4040_evt4040PagtoBenefNaoIdentificado_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evt4080RetencaoRecebimento/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evt4080RetencaoRecebimento/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;un [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_4080_evt4080RetencaoRecebimento_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_4080_evt4080RetencaoRecebimento_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        ///&lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evt4099FechamentoDirf/v2_01_02&quot;
        ///           xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evt4099FechamentoDirf/v2_01_02&quot;
        ///           xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///           xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///           elementFormDefault=&quot;qualified&quot;
        ///           attributeFormDefault=&quot;unqual [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_4099_evt4099FechamentoDirf_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_4099_evt4099FechamentoDirf_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        /// &lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtExclusao/v2_01_02&quot;
        ///            xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtExclusao/v2_01_02&quot;
        ///            xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///            xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///            elementFormDefault=&quot;qualified&quot;
        ///            attributeFormDefaul [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_9000_evtExclusao_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_9000_evtExclusao_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        /// &lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtTotal/v2_01_02&quot;
        ///            xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtTotal/v2_01_02&quot;
        ///            xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///            xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///            elementFormDefault=&quot;qualified&quot;
        ///            attributeFormDefault=&quot;unqualif [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_9001_evtTotal_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_9001_evtTotal_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        /// &lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtRet/v2_01_02&quot;
        ///            xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtRet/v2_01_02&quot;
        ///            xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///            xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///            elementFormDefault=&quot;qualified&quot;
        ///            attributeFormDefault=&quot;unqualifie [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_9005_evtRet_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_9005_evtRet_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        /// &lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v2_01_02&quot;
        ///            xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtTotalContrib/v2_01_02&quot;
        ///            xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///            xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///            elementFormDefault=&quot;qualified&quot;
        ///            attributeFormDefault=&quot;unqu [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_9011_evtTotalContrib_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_9011_evtTotalContrib_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot;?&gt;
        /// &lt;xs:schema targetNamespace=&quot;http://www.reinf.esocial.gov.br/schemas/evtRetCons/v2_01_02&quot;
        ///            xmlns=&quot;http://www.reinf.esocial.gov.br/schemas/evtRetCons/v2_01_02&quot;
        ///            xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;
        ///            xmlns:modulo=&quot;http://www.reinf.esocial.gov.br/schemas/tiposComplexos/tiposReinf/v2_01&quot;
        ///            elementFormDefault=&quot;qualified&quot;
        ///            attributeFormDefault=&quot;unqu [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string R_9015_evtRetCons_v2_01_02_B {
            get {
                return ResourceManager.GetString("R_9015_evtRetCons_v2_01_02_B", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Pesquisa uma cadeia de caracteres localizada semelhante a &lt;?xml version=&quot;1.0&quot; encoding=&quot;utf-8&quot;?&gt;
        /// &lt;xs:schema attributeFormDefault=&quot;qualified&quot; elementFormDefault=&quot;qualified&quot; targetNamespace=&quot;http://www.w3.org/2000/09/xmldsig#&quot;
        ///             xmlns=&quot;http://www.w3.org/2000/09/xmldsig#&quot; xmlns:xs=&quot;http://www.w3.org/2001/XMLSchema&quot;&gt;
        ///  &lt;!-- Schema for XML Signatures
        ///   http://www.w3.org/TR/2002/REC-xmldsig-core-20020212/
        ///   http://www.ietf.org/rfc/rfc3275.txt
        ///   $Revision: 1.20 $ on $Date: 2002/02/08 18:10:20 $
        ///   Schema Definition:
        ///- Made all ds uris list types
        ///- changed RSA modulus [o restante da cadeia de caracteres truncado]&quot;;.
        /// </summary>
        internal static string xmldsig_core_schema {
            get {
                return ResourceManager.GetString("xmldsig_core_schema", resourceCulture);
            }
        }
    }
}
