/*
 * Settings for one delivery e-commerce link: the company, the price type, optional card brands for
 * online and offline payments, endpoint addresses and the credentials of each supported platform.
 * Categoria reads WebService, MerchantIDiFood and TokenAcessoiFood to build every catalog request
 * it sends.
 */
using Evvavex.Serialization;
using static Jalritor.Integracoes.ECommercesConversorEntidades.Enumerados;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class ECommerceDeliveryConfiguracao
    {
        #region Atributos
        public int Cod { get; set; }
        public bool CadastrarClientesAutomaticamente { get; set; }
        /// <summary>
        /// Nullable, so no card brand applies unless the configuration supplies one; online and
        /// offline payments each take their own code and their own type.
        /// </summary>
        public int? CodBandeiraCartaoPagamentoOffline { get; set; }
        public int? CodBandeiraCartaoPagamentoOnline { get; set; }
        public int CodEmpresa { get; set; }
        public int? CodFuncionario { get; set; }
        public int CodProdutoPrecoTipo { get; set; }
        public bool IntegrarPedidosAutomaticamente { get; set; }
        public TipoECommerce Tipo { get; set; }
        public short? TipoBandeiraCartaoPagamentoOffline { get; set; }
        public short? TipoBandeiraCartaoPagamentoOnline { get; set; }
        /// <summary>
        /// Base address that Categoria hands to Comunicacao; each request appends its catalog path
        /// to it.
        /// </summary>
        public string WebService { get; set; }
        public string WebServiceAutenticacao { get; set; }
        public string ChaveAcessoAnotaAi { get; set; }
        public string ChaveAPIAnotaMeuPedido { get; set; }
        public string AccessTokenDeliveryMuch { get; set; }
        public string ClientIDDeliveryMuch { get; set; }
        public string ClientSecretDeliveryMuch { get; set; }
        public string MerchantIDDeliveryMuch { get; set; }
        public string PasswordDeliveryMuch { get; set; }
        public string RefreshTokenDeliveryMuch { get; set; }
        public string ScopeDeliveryMuch { get; set; }
        public string UsernameDeliveryMuch { get; set; }
        public string ClientIDiFood { get; set; }
        public string ClientSecretiFood { get; set; }
        public int? CodMotoboyIFood { get; set; }
        /// <summary>
        /// Categoria places this merchant id in every catalog URL path and sends TokenAcessoiFood
        /// as the bearer header.
        /// </summary>
        public string MerchantIDiFood { get; set; }
        public string TokenAcessoiFood { get; set; }
        /// <summary>
        /// Defaults: the integration system starts as _1Clic, product text and price sending start
        /// enabled, and stock sending starts disabled.
        /// </summary>
        public SistemaIntegracao SistemaIntegracao { get; set; } = SistemaIntegracao._1Clic;
        public bool EnviarTextoProduto { get; set; } = true;
        public bool EnviarPrecoProduto { get; set; } = true;
        public bool EnviarEstoqueProduto { get; set; } = false;
        #endregion
    }
}
