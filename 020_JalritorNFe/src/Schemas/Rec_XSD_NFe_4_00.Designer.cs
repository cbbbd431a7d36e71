namespace Jalritor.NF_e.Schemas {
    /// <summary>
    ///   Resource class of the 4.00 layout schemas (Rec_XSD_NFe_4_00.resx), read by ValidarXml.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Rec_XSD_NFe_4_00 {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal Rec_XSD_NFe_4_00() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.NF_e.Schemas.Rec_XSD_NFe_4_00", typeof(Rec_XSD_NFe_4_00).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static string nfe_v4_00 {
            get {
                return ResourceManager.GetString("nfe_v4_00", resourceCulture);
            }
        }
        
        internal static string leiauteNFe_v4_00 {
            get {
                return ResourceManager.GetString("leiauteNFe_v4_00", resourceCulture);
            }
        }
        
        internal static string tiposBasico_v4_00 {
            get {
                return ResourceManager.GetString("tiposBasico_v4_00", resourceCulture);
            }
        }
        
        internal static string tiposBasico_v1_03 {
            get {
                return ResourceManager.GetString("tiposBasico_v1_03", resourceCulture);
            }
        }
        
        internal static string xmldsig_core_schema_v1_01 {
            get {
                return ResourceManager.GetString("xmldsig_core_schema_v1_01", resourceCulture);
            }
        }
        
        internal static string consReciNFe_v4_00 {
            get {
                return ResourceManager.GetString("consReciNFe_v4_00", resourceCulture);
            }
        }
        
        internal static string consSitNFe_v4_00 {
            get {
                return ResourceManager.GetString("consSitNFe_v4_00", resourceCulture);
            }
        }
        
        internal static string leiauteConsSitNFe_v4_00 {
            get {
                return ResourceManager.GetString("leiauteConsSitNFe_v4_00", resourceCulture);
            }
        }
        
        internal static string consCad_v2_00 {
            get {
                return ResourceManager.GetString("consCad_v2_00", resourceCulture);
            }
        }
        
        internal static string leiauteConsultaCadastro_v2_00 {
            get {
                return ResourceManager.GetString("leiauteConsultaCadastro_v2_00", resourceCulture);
            }
        }
        
        internal static string confRecebto_v1_00 {
            get {
                return ResourceManager.GetString("confRecebto_v1_00", resourceCulture);
            }
        }
        
        internal static string leiauteConfRecebto_v1_00 {
            get {
                return ResourceManager.GetString("leiauteConfRecebto_v1_00", resourceCulture);
            }
        }
        
        internal static string cancNFe_v2_00 {
            get {
                return ResourceManager.GetString("cancNFe_v2_00", resourceCulture);
            }
        }
        
        internal static string leiauteCancNFe_v2_00 {
            get {
                return ResourceManager.GetString("leiauteCancNFe_v2_00", resourceCulture);
            }
        }
        
        internal static string CCe_v1_00 {
            get {
                return ResourceManager.GetString("CCe_v1_00", resourceCulture);
            }
        }
        
        internal static string leiauteCCe_v1_00 {
            get {
                return ResourceManager.GetString("leiauteCCe_v1_00", resourceCulture);
            }
        }
        
        internal static string consStatServ_v4_00 {
            get {
                return ResourceManager.GetString("consStatServ_v4_00", resourceCulture);
            }
        }
        
        internal static string leiauteConsStatServ_v4_00 {
            get {
                return ResourceManager.GetString("leiauteConsStatServ_v4_00", resourceCulture);
            }
        }
        
        internal static string inutNFe_v4_00 {
            get {
                return ResourceManager.GetString("inutNFe_v4_00", resourceCulture);
            }
        }
        
        internal static string leiauteInutNFe_v4_00 {
            get {
                return ResourceManager.GetString("leiauteInutNFe_v4_00", resourceCulture);
            }
        }
    }
}
