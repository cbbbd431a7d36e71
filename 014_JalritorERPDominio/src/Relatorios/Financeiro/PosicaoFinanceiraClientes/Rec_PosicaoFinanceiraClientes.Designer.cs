namespace Jalritor.ERP.Dominio.Relatorios.Financeiro.PosicaoFinanceiraClientes {
    using System;
    
    
    /// <summary>
    ///   Uma classe de recurso de tipo de alta severidade para pesquisar cadeias de caracteres localizadas etc.
    /// </summary>
    // Essa classe foi gerada automaticamente pela classe StronglyTypedResourceBuilder
    // através de uma ferramenta como ResGen ou Visual Studio.
    // Para adicionar ou remover um associado, edite o arquivo .ResX e execute ResGen novamente
    // com a opção /str ou recrie novamente o projeto do VS.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Rec_PosicaoFinanceiraClientes {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Rec_PosicaoFinanceiraClientes() {
        }
        
        /// <summary>
        ///   Retorna a instância de ResourceManager armazenada em cache usada por essa classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.ERP.Dominio.Relatorios.Financeiro.PosicaoFinanceiraClientes.Rec_Po" +
                            "sicaoFinanceiraClientes", typeof(Rec_PosicaoFinanceiraClientes).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Substitui a propriedade CurrentUICulture do thread atual para todas as
        ///   pesquisas de recursos usando essa classe de recurso de tipo de alta severidade.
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
        ///   Pesquisa um recurso binário localizado semelhante a System.Byte[].
        /// </summary>
        internal static byte[] PosicaoFinanceiraAdiantamentos {
            get {
                object obj = ResourceManager.GetObject("PosicaoFinanceiraAdiantamentos", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Pesquisa um recurso binário localizado semelhante a System.Byte[].
        /// </summary>
        internal static byte[] PosicaoFinanceiraClientes {
            get {
                object obj = ResourceManager.GetObject("PosicaoFinanceiraClientes", resourceCulture);
                return ((byte[])(obj));
            }
        }
        
        /// <summary>
        ///   Pesquisa um recurso binário localizado semelhante a System.Byte[].
        /// </summary>
        internal static byte[] ResumoCheques {
            get {
                object obj = ResourceManager.GetObject("ResumoCheques", resourceCulture);
                return ((byte[])(obj));
            }
        }
    }
}
