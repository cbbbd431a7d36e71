#pragma warning disable 1591

namespace Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes {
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
    internal class Rec_Movimentacoes {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Rec_Movimentacoes() {
        }
        
        /// <summary>
        ///   Retorna a instância de ResourceManager armazenada em cache usada por essa classe.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalritor.ERP.Dominio.Relatorios.Estoques.Movimentacoes.Rec_Movimentacoes", typeof(Rec_Movimentacoes).Assembly);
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
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] MovimentacoesCentroCusto {
			get {
				object obj = ResourceManager.GetObject("MovimentacoesCentroCusto", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] MovimentacoesClientes {
			get {
				object obj = ResourceManager.GetObject("MovimentacoesClientes", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] MovimentacoesClientesNotasItens {
			get {
				object obj = ResourceManager.GetObject("MovimentacoesClientesNotasItens", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] MovimentacoesClientesSintetico {
			get {
				object obj = ResourceManager.GetObject("MovimentacoesClientesSintetico", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] MovimentacoesFormasPagamento {
			get {
				object obj = ResourceManager.GetObject("MovimentacoesFormasPagamento", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] MovimentacoesLotes {
			get {
				object obj = ResourceManager.GetObject("MovimentacoesLotes", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] MovimentacoesNotas {
			get {
				object obj = ResourceManager.GetObject("MovimentacoesNotas", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] MovimentacoesNotasItens {
			get {
				object obj = ResourceManager.GetObject("MovimentacoesNotasItens", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] MovimentacoesNotasSintetico {
			get {
				object obj = ResourceManager.GetObject("MovimentacoesNotasSintetico", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] MovimentacoesProdutos {
			get {
				object obj = ResourceManager.GetObject("MovimentacoesProdutos", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] MovimentacoesProdutosNotasItens {
			get {
				object obj = ResourceManager.GetObject("MovimentacoesProdutosNotasItens", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] MovimentacoesProdutosSintetico {
			get {
				object obj = ResourceManager.GetObject("MovimentacoesProdutosSintetico", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] Movimentacoes_Geral {
			get {
				object obj = ResourceManager.GetObject("Movimentacoes_Geral", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] ResumoCategoriaProdutos {
			get {
				object obj = ResourceManager.GetObject("ResumoCategoriaProdutos", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] ResumoCentrosCusto {
			get {
				object obj = ResourceManager.GetObject("ResumoCentrosCusto", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] ResumoClientesSemVenda {
			get {
				object obj = ResourceManager.GetObject("ResumoClientesSemVenda", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] ResumoCondicoesPagamento {
			get {
				object obj = ResourceManager.GetObject("ResumoCondicoesPagamento", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] ResumoFormasPagamento {
			get {
				object obj = ResourceManager.GetObject("ResumoFormasPagamento", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] ResumoGrupoSimilaridade {
			get {
				object obj = ResourceManager.GetObject("ResumoGrupoSimilaridade", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] ResumoGrupos {
			get {
				object obj = ResourceManager.GetObject("ResumoGrupos", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] ResumoMarcas {
			get {
				object obj = ResourceManager.GetObject("ResumoMarcas", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] ResumoNaturezas {
			get {
				object obj = ResourceManager.GetObject("ResumoNaturezas", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] ResumoProdutos {
			get {
				object obj = ResourceManager.GetObject("ResumoProdutos", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] ResumoProdutosGrades {
			get {
				object obj = ResourceManager.GetObject("ResumoProdutosGrades", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] ResumoProdutosPesos {
			get {
				object obj = ResourceManager.GetObject("ResumoProdutosPesos", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] ResumoTabelaPreco {
			get {
				object obj = ResourceManager.GetObject("ResumoTabelaPreco", resourceCulture);
				return ((byte[])(obj));
			}
		}

		/// <summary>
		///   Localiza um objeto byte semelhante a (byte[]).
		/// </summary>
		internal static byte[] ResumoVendedores {
			get {
				object obj = ResourceManager.GetObject("ResumoVendedores", resourceCulture);
				return ((byte[])(obj));
			}
		}
	}
}
#pragma warning restore 1591
