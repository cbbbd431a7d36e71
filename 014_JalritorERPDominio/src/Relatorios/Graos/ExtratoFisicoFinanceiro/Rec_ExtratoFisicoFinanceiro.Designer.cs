// Resource class of the grain sales' physical and financial statement's plain layout (Rec_ExtratoFisicoFinanceiro.resx).
namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoFisicoFinanceiro {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Rec_ExtratoFisicoFinanceiro {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal Rec_ExtratoFisicoFinanceiro() {
        }
        
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoFisicoFinanceiro.Rec_ExtratoFisicoFinanceiro", typeof(Rec_ExtratoFisicoFinanceiro).Assembly);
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
        
        internal static byte[] RL_GraosExtratoFisicoFinanceiroVendas {
            get {
                object obj = ResourceManager.GetObject("RL_GraosExtratoFisicoFinanceiroVendas", resourceCulture);
                return ((byte[])(obj));
            }
        }
    }
}
