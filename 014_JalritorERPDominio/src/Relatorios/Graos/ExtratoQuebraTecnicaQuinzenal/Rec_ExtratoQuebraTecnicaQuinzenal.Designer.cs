// Resource class of the fortnightly technical loss statement's plain layout (Rec_ExtratoQuebraTecnicaQuinzenal.resx).
namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoQuebraTecnicaQuinzenal {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Rec_ExtratoQuebraTecnicaQuinzenal {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal Rec_ExtratoQuebraTecnicaQuinzenal() {
        }
        
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoQuebraTecnicaQuinzenal.Rec_ExtratoQuebraTecnicaQuinzenal", typeof(Rec_ExtratoQuebraTecnicaQuinzenal).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static byte[] ExtratoQuebraTecnicaQuinzenal {
            get {
                object obj = ResourceManager.GetObject("ExtratoQuebraTecnicaQuinzenal", resourceCulture);
                return ((byte[])(obj));
            }
        }
    }
}
