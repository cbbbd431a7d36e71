namespace Jalritor.NF_e.Schemas {
    /// <summary>
    ///   Uma classe de recurso de tipo de alta segurança, para pesquisar cadeias de caracteres localizadas etc.
    /// </summary>
    // Esta classe foi gerada automaticamente pela classe StronglyTypedResourceBuilder
    // através de uma ferramenta como ResGen ou Visual Studio.
    // Para adicionar ou remover um associado, edite o arquivo .ResX e execute ResGen novamente
    // com a opção /str, ou recrie o projeto VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Rec_XSD_NFe {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Rec_XSD_NFe() {
        }
        
        /// <summary>
        ///   Retorna a instância de ResourceManager armazenada em cache usada por essa classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.NF_e.Schemas.Rec_XSD_NFe", typeof(Rec_XSD_NFe).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Substitui a propriedade CurrentUICulture do thread atual para todas as
        ///   pesquisas de recursos que usam esta classe de recurso de tipo de alta segurança.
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
        
        internal static string cancNFe_v2_00 {
            get {
                return ResourceManager.GetString("cancNFe_v2_00", resourceCulture);
            }
        }

        internal static string CCe_v1_00 {
            get {
                return ResourceManager.GetString("CCe_v1_00", resourceCulture);
            }
        }
        
        internal static string confRecebto_v1_00 {
            get {
                return ResourceManager.GetString("confRecebto_v1_00", resourceCulture);
            }
        }

        internal static string consCad_v2_00 {
            get {
                return ResourceManager.GetString("consCad_v2_00", resourceCulture);
            }
        }
        
        internal static string consReciNFe_v3_10 {
            get {
                return ResourceManager.GetString("consReciNFe_v3_10", resourceCulture);
            }
        }
        
        internal static string consSitNFe_v3_10 {
            get {
                return ResourceManager.GetString("consSitNFe_v3_10", resourceCulture);
            }
        }
        
        internal static string consStatServ_v3_10 {
            get {
                return ResourceManager.GetString("consStatServ_v3_10", resourceCulture);
            }
        }
        
        internal static string distDFeInt_v1_01 {
            get {
                return ResourceManager.GetString("distDFeInt_v1_01", resourceCulture);
            }
        }
        
        internal static string downloadNFe_v1_00 {
            get {
                return ResourceManager.GetString("downloadNFe_v1_00", resourceCulture);
            }
        }
        
        internal static string enviNFe_v3_10 {
            get {
                return ResourceManager.GetString("enviNFe_v3_10", resourceCulture);
            }
        }
        
        internal static string inutNFe_v3_10 {
            get {
                return ResourceManager.GetString("inutNFe_v3_10", resourceCulture);
            }
        }

        internal static string leiauteCancNFe_v2_00 {
            get {
                return ResourceManager.GetString("leiauteCancNFe_v2_00", resourceCulture);
            }
        }

        internal static string leiauteCCe_v1_00 {
            get {
                return ResourceManager.GetString("leiauteCCe_v1_00", resourceCulture);
            }
        }

        internal static string leiauteConfRecebto_v1_00 {
            get {
                return ResourceManager.GetString("leiauteConfRecebto_v1_00", resourceCulture);
            }
        }
        
        internal static string leiauteConsSitNFe_v3_10 {
            get {
                return ResourceManager.GetString("leiauteConsSitNFe_v3_10", resourceCulture);
            }
        }
        
        internal static string leiauteConsStatServ_v3_10 {
            get {
                return ResourceManager.GetString("leiauteConsStatServ_v3_10", resourceCulture);
            }
        }

        internal static string leiauteConsultaCadastro_v2_00 {
            get {
                return ResourceManager.GetString("leiauteConsultaCadastro_v2_00", resourceCulture);
            }
        }
        
        internal static string leiauteDistDFe_1_01 {
            get {
                return ResourceManager.GetString("leiauteDistDFe_1_01", resourceCulture);
            }
        }
        
        internal static string leiauteDownloadNFe_v1_00 {
            get {
                return ResourceManager.GetString("leiauteDownloadNFe_v1_00", resourceCulture);
            }
        }
        
        internal static string leiauteInutNFe_v3_10 {
            get {
                return ResourceManager.GetString("leiauteInutNFe_v3_10", resourceCulture);
            }
        }
        
        internal static string leiauteNFe_v3_10 {
            get {
                return ResourceManager.GetString("leiauteNFe_v3_10", resourceCulture);
            }
        }

        internal static string nfe_v3_10 {
            get {
                return ResourceManager.GetString("nfe_v3_10", resourceCulture);
            }
        }
        
        internal static string procInutNFe_v3_10 {
            get {
                return ResourceManager.GetString("procInutNFe_v3_10", resourceCulture);
            }
        }

        internal static string procNFe_v3_10 {
            get {
                return ResourceManager.GetString("procNFe_v3_10", resourceCulture);
            }
        }
        
        internal static string retConsReciNFe_v3_10 {
            get {
                return ResourceManager.GetString("retConsReciNFe_v3_10", resourceCulture);
            }
        }
        
        internal static string retConsSitNFe_v3_10 {
            get {
                return ResourceManager.GetString("retConsSitNFe_v3_10", resourceCulture);
            }
        }
        
        internal static string retConsStatServ_v3_10 {
            get {
                return ResourceManager.GetString("retConsStatServ_v3_10", resourceCulture);
            }
        }
        
        internal static string retEnviNFe_v3_10 {
            get {
                return ResourceManager.GetString("retEnviNFe_v3_10", resourceCulture);
            }
        }
        
        internal static string retInutNFe_v3_10 {
            get {
                return ResourceManager.GetString("retInutNFe_v3_10", resourceCulture);
            }
        }

        internal static string tiposBasico_v1_03 {
            get {
                return ResourceManager.GetString("tiposBasico_v1_03", resourceCulture);
            }
        }

        internal static string tiposBasico_v3_10 {
            get {
                return ResourceManager.GetString("tiposBasico_v3_10", resourceCulture);
            }
        }
        
        internal static string tiposDistDFe_v1_01 {
            get {
                return ResourceManager.GetString("tiposDistDFe_v1_01", resourceCulture);
            }
        }
        
        internal static string xmldsig_core_schema_v1_01 {
            get {
                return ResourceManager.GetString("xmldsig_core_schema_v1_01", resourceCulture);
            }
        }
    }
}
