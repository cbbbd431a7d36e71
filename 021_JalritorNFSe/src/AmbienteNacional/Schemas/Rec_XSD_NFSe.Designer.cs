namespace Jalritor.NFS_e.AmbienteNacional.Schemas {
    using System.Diagnostics;
    using System.Resources;
    using System.Reflection;
    using System.Globalization;
    using System.ComponentModel;
    using System.Runtime.CompilerServices;
    using System.CodeDom.Compiler;
    using System.Xml.Serialization;
    
    
    [GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [DebuggerNonUserCodeAttribute()]
    [CompilerGeneratedAttribute()]
    internal class Rec_XSD_NFSe {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Rec_XSD_NFSe() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.NFS_e.AmbienteNacional.Schemas.Rec_XSD_NFSe", typeof(Rec_XSD_NFSe).Assembly);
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
        
        internal static string DPS_v1_00 {
            get {
                return ResourceManager.GetString("DPS_v1_00", resourceCulture);
            }
        }
        
        internal static string evento_v1_00 {
            get {
                return ResourceManager.GetString("evento_v1_00", resourceCulture);
            }
        }
        
        internal static string NFSe_v1_00 {
            get {
                return ResourceManager.GetString("NFSe_v1_00", resourceCulture);
            }
        }
        
        internal static string pedRegEvento_v1_00 {
            get {
                return ResourceManager.GetString("pedRegEvento_v1_00", resourceCulture);
            }
        }
        
        internal static string tiposComplexos_v1_00 {
            get {
                return ResourceManager.GetString("tiposComplexos_v1_00", resourceCulture);
            }
        }
        
        internal static string tiposEventos_v1_00 {
            get {
                return ResourceManager.GetString("tiposEventos_v1_00", resourceCulture);
            }
        }
        
        internal static string tiposSimples_v1_00 {
            get {
                return ResourceManager.GetString("tiposSimples_v1_00", resourceCulture);
            }
        }
        
        internal static string xmldsig_core_schema_v1_00 {
            get {
                return ResourceManager.GetString("xmldsig_core_schema_v1_00", resourceCulture);
            }
        }
    }
}
