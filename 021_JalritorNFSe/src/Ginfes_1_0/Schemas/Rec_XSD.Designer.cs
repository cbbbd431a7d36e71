namespace Jalritor.NFS_e.Ginfes_1_0.Schemas {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Rec_XSD {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Rec_XSD() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.NFS_e.Ginfes_1_0.Schemas.Rec_XSD", typeof(Rec_XSD).Assembly);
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
        
        internal static string servico_cancelar_nfse_envio_v03 {
            get {
                return ResourceManager.GetString("servico_cancelar_nfse_envio_v03", resourceCulture);
            }
        }
        
        internal static string servico_consultar_lote_rps_envio_v03 {
            get {
                return ResourceManager.GetString("servico_consultar_lote_rps_envio_v03", resourceCulture);
            }
        }
        
        internal static string servico_consultar_nfse_envio_v03 {
            get {
                return ResourceManager.GetString("servico_consultar_nfse_envio_v03", resourceCulture);
            }
        }
        
        internal static string servico_consultar_nfse_rps_envio_v03 {
            get {
                return ResourceManager.GetString("servico_consultar_nfse_rps_envio_v03", resourceCulture);
            }
        }
        
        internal static string servico_consultar_situacao_lote_rps_envio_v03 {
            get {
                return ResourceManager.GetString("servico_consultar_situacao_lote_rps_envio_v03", resourceCulture);
            }
        }
        
        internal static string servico_enviar_lote_rps_envio_v03 {
            get {
                return ResourceManager.GetString("servico_enviar_lote_rps_envio_v03", resourceCulture);
            }
        }
        
        internal static string tipos_v03 {
            get {
                return ResourceManager.GetString("tipos_v03", resourceCulture);
            }
        }
        
        internal static string xmldsig_core_schema20020212 {
            get {
                return ResourceManager.GetString("xmldsig_core_schema20020212", resourceCulture);
            }
        }
    }
}
