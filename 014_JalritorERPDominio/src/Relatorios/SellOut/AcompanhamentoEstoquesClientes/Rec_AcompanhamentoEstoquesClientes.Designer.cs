// Resource class of the customers' stock follow-up report's plain layouts (Rec_AcompanhamentoEstoquesClientes.resx), one per grouping.
namespace Jalritor.ERP.Dominio.Relatorios.SellOut.AcompanhamentoEstoquesClientes {
    /// <summary>
    ///   Uma classe de recurso de tipo inflexível, para pesquisar cadeias de caracteres localizadas etc.
    /// </summary>
    // Esta classe foi gerada automaticamente pela classe StronglyTypedResourceBuilder
    // através de uma ferramenta como ResGen ou Visual Studio.
    // Para adicionar ou remover um associado, edite o arquivo .ResX e execute ResGen novamente
    // com a opção /str, ou recrie o projeto do VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal partial class Rec_AcompanhamentoEstoquesClientes {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Rec_AcompanhamentoEstoquesClientes() {
        }
        
        /// <summary>
        ///   Retorna a instância de ResourceManager armazenada em cache usada por essa classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.ERP.Dominio.Relatorios.SellOut.AcompanhamentoEstoquesClientes.Rec_AcompanhamentoEstoquesClientes", typeof(Rec_AcompanhamentoEstoquesClientes).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Substitui a propriedade CurrentUICulture do thread atual para todas as
        ///   pesquisas de recursos que usam esta classe de recurso de tipo inflexível.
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
        ///   Pesquisa um recurso de tipo byte[] localizado.
        /// </summary>
        internal static byte[] RelatorioAcompanhamentoEstoquesClientes {
            get {
                object obj = ResourceManager.GetObject("RelatorioAcompanhamentoEstoquesClientes", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Pesquisa um recurso de tipo byte[] localizado.
        /// </summary>
        internal static byte[] RelatorioAcompanhamentoEstoquesClientesVendedores {
            get {
                object obj = ResourceManager.GetObject("RelatorioAcompanhamentoEstoquesClientesVendedores", resourceCulture);
                return ((byte[])(obj));
            }
        }
    }
}
