/*
 * Carries one store integration's settings: which platform it is, endpoint and company data,
 * per-platform credentials and tokens grouped under comments, flags that choose which product data
 * is sent, and options for invoices, titles, promotions and stock. It is a plain property bag with
 * no logic, so any field left unset keeps its type default: null for strings, 0 for ints, false
 * for bools and DateTime.MinValue for dates.
 */
using Jalritor.Util;
using System;
using TipoECommerce = Jalritor.Integracoes.ECommercesDelivery.Entidades.TipoECommerce;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class ECommerceConfiguracao
    {
        public int Cod { get; set; }
        /// <summary>
        /// TipoECommerce comes from the ECommercesDelivery namespace through the alias in the
        /// usings, not from this namespace.
        /// </summary>
        public TipoECommerce Tipo { get; set; }
        public string WebService { get; set; }
        public string AbreviaturaEmpresa { get; set; }
        public string EmailEmpresa { get; set; }
        public int ClientID { get; set; }
        public string ClientSecret { get; set; }
        public string TokenNuvemShop { get; set; }
        public int UserIDNuvemShop { get; set; }
        public string LoginMagento { get; set; }
        public string SenhaMagento { get; set; }
        public string AccessTokenTrayCommerce { get; set; }
        public string RefreshTokenTrayCommerce { get; set; }
        public string ConsumerKeyTrayCommerce { get; set; }
        public string ConsumerSecretTrayCommerce { get; set; }
        public string Code { get; set; }
        public TipoCadastroVariacaoProdutoTrayCommerce TipoCadastroVariacaoProdutoTrayCommerce { get; set; }
        /// <summary>
        /// Non-nullable, so an unset promotion window reads as DateTime.MinValue rather than null.
        /// </summary>
        public DateTime DataInicioPromocaoTrayCommerce { get; set; }
        public DateTime DataFimPromocaoTrayCommerce { get; set; }
        /// <summary>
        /// These nullable bools, like UtilizarControleQuantidadeEmbalagemPedidoPortalCliente, have
        /// a third state, null, that stays apart from false when the option was never set.
        /// </summary>
        public bool? AtualizarPedidosNotasFiscaisEmitidas { get; set; }
        public DateTime? DataInicioEnvioNotas { get; set; }
        /// <summary>
        /// The identifier contains an accented letter, which C# allows; every reference must spell
        /// it exactly that way.
        /// </summary>
        public bool EnviarEstoqueDisponívelMaiorQueZero { get; set; }
        public bool NaoAtualizarDadosCadastrais { get; set; }
        public bool? UtilizarControleQuantidadeEmbalagemPedidoPortalCliente { get; set; }
        public bool HabilitarAtualizacaoDocumentos { get; set; }
        public int? CodTokenAPI { get; set; }

        //LojaIntegrada
        public string ChaveAPILojaIntegrada { get; set; }
        public string ChaveAplicacaoLojaIntegrada { get; set; }

        //Hub2b
        public string ClientIDHub2b { get; set; }
        public string ClientSecretHub2b { get; set; }
        public string LoginHub2b { get; set; }
        public string SenhaHub2b { get; set; }
        public string AccessTokenHub2b { get; set; }
        public string RefreshTokenHub2b { get; set; }
        public string TokenHub2b { get; set; }
        public int IDTenantHub2b { get; set; }

        //Documentos Enviados Na Integração
        public bool EnviarDescricaoProduto { get; set; }
        public bool EnviarTextoProduto { get; set; }
        public bool EnviarReferenciaProduto { get; set; }
        public bool EnviarCodigoProdutoReferenciaProduto { get; set; }
        public bool EnviarPrecoProduto { get; set; }
        public bool EnviarPesoProduto { get; set; }
        public bool EnviarEstoqueProduto { get; set; }
        public bool EnviarImagemProduto { get; set; }
        public bool EnviarVideoProduto { get; set; }
        public bool EnviarDimensoesProduto { get; set; }
        public bool EnviarMarcaProduto { get; set; }
        /// <summary>
        /// Produto.Post and Produto.Put read EnviarNCMProduto and EnviarCESTProduto: when a flag is
        /// false, a new product is posted with an empty NCM or CEST, and an update sends back the
        /// value the store already holds.
        /// </summary>
        public bool EnviarNCMProduto { get; set; }
        public bool EnviarCESTProduto { get; set; }

        //Dooca Commerce
        public bool TipoAmbienteDoocaCommerce { get; set; }
        public string TokenDoocaCommerce { get; set; }

        //MagaZord
        public string TokenMagaZord { get; set; }
        public string SenhaMagaZord { get; set; }

        //MercadoLivre
        public string UrlRedirecionamentoMercadoLivre { get; set; }
        public string AppIDMercadoLivre { get; set; }
        public string ClientSecretMercadoLivre { get; set; }
        public bool TipoAmbienteMercadoLivre { get; set; }
        public string AccessTokenMercadoLivre { get; set; }
        public string RefreshTokenMercadoLivre { get; set; }
        public string CodeMercadoLivre { get; set; }
        public string EnderecoExternoSistema { get; set; }
        public UnidadeMedidaPeso UnidadeMedidaPeso { get; set; }

        //AnotaMeuPedido
        public string ChaveAPIAnotaMeuPedido { get; set; }
        public int EmpresaAtiva { get; set; }

        //VNDA
        public string TokenVNDA { get; set; }

        //Mercos
        public string ApplicationTokenMercos { get; set; }
        public string CompanyTokenMercos { get; set; }

        //Titulos
        public bool IntegrarTitulos { get; set; }


        public int CodProdutosPrecosTiposPrecoPromocao { get; set; }

        //Habilitar integração apenas de produtos com grades associadas.
        public bool EnviarApenasProdutosGradesAssociados { get; set; }

        public bool IntegrarDadosEnvio { get; set; }
    }
}
