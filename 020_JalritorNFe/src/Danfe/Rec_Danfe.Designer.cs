namespace Jalritor.NF_e.Danfe {
    using System;
    
    
    /// <summary>
    ///   Uma classe de recurso fortemente tipado, para pesquisar cadeias de caracteres localizadas etc.
    /// </summary>
    // Essa classe foi gerada automaticamente pela classe StronglyTypedResourceBuilder
    // através de uma ferramenta como ResGen ou Visual Studio.
    // Para adicionar ou remover um associado, edite o arquivo .ResX e execute ResGen novamente
    // com a opção /str, ou recrie o projeto do VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Rec_Danfe {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Rec_Danfe() {
        }
        
        /// <summary>
        ///   Retorna a instância de ResourceManager armazenada em cache usada por essa classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.NF_e.Danfe.Rec_Danfe", typeof(Rec_Danfe).Assembly);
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
        ///   Procura um recurso localizado do tipo System.Byte[].
        /// </summary>
        internal static byte[] Danfe {
            get {
                object obj = ResourceManager.GetObject("Danfe", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Procura um recurso localizado do tipo System.Byte[].
        /// </summary>
        internal static byte[] Danfe_FormasPagamento {
            get {
                object obj = ResourceManager.GetObject("Danfe_FormasPagamento", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Procura um recurso localizado do tipo System.Byte[].
        /// </summary>
        internal static byte[] Danfe_FormasPagamentoItem {
            get {
                object obj = ResourceManager.GetObject("Danfe_FormasPagamentoItem", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Procura um recurso localizado do tipo System.Byte[].
        /// </summary>
        internal static byte[] Danfe_LocalEntrega {
            get {
                object obj = ResourceManager.GetObject("Danfe_LocalEntrega", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Procura um recurso localizado do tipo System.Byte[].
        /// </summary>
        internal static byte[] Danfe_LocalRetirada {
            get {
                object obj = ResourceManager.GetObject("Danfe_LocalRetirada", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Procura um recurso localizado do tipo System.Byte[].
        /// </summary>
        internal static byte[] Danfe_Produtos {
            get {
                object obj = ResourceManager.GetObject("Danfe_Produtos", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Procura um recurso localizado do tipo System.Byte[].
        /// </summary>
        internal static byte[] Danfe_ProdutosEmbalagem {
            get {
                object obj = ResourceManager.GetObject("Danfe_ProdutosEmbalagem", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Procura um recurso localizado do tipo System.Byte[].
        /// </summary>
        internal static byte[] Danfe_ProdutosEmbalagem1 {
            get {
                object obj = ResourceManager.GetObject("Danfe_ProdutosEmbalagem1", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Procura um recurso localizado do tipo System.Byte[].
        /// </summary>
        internal static byte[] DanfeNfce {
            get {
                object obj = ResourceManager.GetObject("DanfeNfce", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Procura um recurso localizado do tipo System.Byte[].
        /// </summary>
        internal static byte[] DanfeNFce_ComprovanteSenhaRetirada {
            get {
                object obj = ResourceManager.GetObject("DanfeNFce_ComprovanteSenhaRetirada", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Procura um recurso localizado do tipo System.Byte[].
        /// </summary>
        internal static byte[] DanfeNfce_ComprovanteTEF {
            get {
                object obj = ResourceManager.GetObject("DanfeNfce_ComprovanteTEF", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Procura um recurso localizado do tipo System.Byte[].
        /// </summary>
        internal static byte[] DanfeNfce_FormasPagamento {
            get {
                object obj = ResourceManager.GetObject("DanfeNfce_FormasPagamento", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Procura um recurso localizado do tipo System.Byte[].
        /// </summary>
        internal static byte[] DanfeNfce_Parcelamentos {
            get {
                object obj = ResourceManager.GetObject("DanfeNfce_Parcelamentos", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Procura um recurso localizado do tipo System.Byte[].
        /// </summary>
        internal static byte[] DanfeNfce_Produtos {
            get {
                object obj = ResourceManager.GetObject("DanfeNfce_Produtos", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Procura um recurso localizado do tipo System.Byte[].
        /// </summary>
        internal static byte[] DanfeSimplificado {
            get {
                object obj = ResourceManager.GetObject("DanfeSimplificado", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Procura um recurso localizado do tipo System.Drawing.Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap LogoNFCe {
            get {
                object obj = ResourceManager.GetObject("LogoNFCe", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
    }
}
