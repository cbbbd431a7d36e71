/*
 * Routes each integration request to the adapter for the configured store or marketplace platform.
 * The constructor checks, for its platform type, that the credentials that type needs are filled
 * in, and then keeps the configuration for later calls. Each instance method switches on that same
 * type, builds a new adapter from the stored settings, delegates the call and returns the result.
 * A type with no case gets its own input back, an empty object or list, null, or an empty string.
 * AnotaMeuPedido is reached indirectly: entities are converted to the delivery model, the delivery
 * integration is called, and the results are converted back.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;
using TipoECommerce = Jalritor.Integracoes.ECommercesDelivery.Entidades.TipoECommerce;

namespace Jalritor.Integracoes.ECommerces
{
    /// <summary>
    /// Classe para integração com E-Commerces
    /// </summary>
    public class ECommerces : IECommerce
    {
        /// <summary>
        /// Settings kept by the constructor. Every instance method reads Tipo from it to choose an
        /// adapter, then passes the adapter either individual credentials or the whole object. Only
        /// the constructor assigns it. GerarTokenAcesso is static and cannot update it, so a token
        /// produced there reaches an instance only when a new ECommerces is built from the returned
        /// configuration.
        /// </summary>
        private ECommerceConfiguracao eCommerceConfiguracao;
        /// <summary>
        /// Validates the configuration for its Tipo. Checks run top to bottom and the first empty
        /// field throws, so a Tray setup missing both key and secret reports only the key. A string
        /// counts as missing when it is null, empty or whitespace; a numeric ID counts as missing
        /// when it is zero. A type with no case below passes without any check.
        /// </summary>
        public ECommerces(ECommerceConfiguracao eCommerceConfiguracao)
        {
            // Stored before the checks. If a check throws, the constructor never completes and the
            // caller receives no instance, so the unchecked value is never used by the methods
            // below.
            this.eCommerceConfiguracao = eCommerceConfiguracao;
            // A null configuration fails here with NullReferenceException, because Tipo is read
            // without a guard.
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.NuvemShop:
                    // ClientID is numeric for NuvemShop, so zero is what marks it as not
                    // configured.
                    if (eCommerceConfiguracao.ClientID == 0)
                        throw new RegraDeNegocioException("Client ID não configurado! Revise o configurador do e-commerce para informar o Client ID de sua loja Nuvem Shop.");
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.ClientSecret))
                        throw new RegraDeNegocioException("Client Secret não configurado! Vá para o configurador do e-commerce e informe o Client Secret de sua loja Nuvem Shop.");
                    // The token and the user ID are tested together, and a gap in either raises
                    // TokenException instead of RegraDeNegocioException. The separate exception
                    // type lets the caller tell "generate a token now" apart from a settings error
                    // and then call GerarTokenAcesso.
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.TokenNuvemShop) || eCommerceConfiguracao.UserIDNuvemShop == 0)
                        throw new Excecao.TokenException("Token expirado ou não configurado. Selecione confirmar para gerar o token agora.");
                    break;
                // Magento needs only the API login and password here. The WebService address its
                // adapter is also built with is not checked.
                case TipoECommerce.Magento_2_0:
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.LoginMagento))
                        throw new RegraDeNegocioException("Login não configurado! Revise o configurador do e-commerce para informar o login de API de sua loja.");
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.SenhaMagento))
                        throw new RegraDeNegocioException("Senha não configurada! Vá para o configurador do e-commerce e informe a senha de API de sua loja.");
                    break;
                // The consumer key, secret and code are entered by the user, so a gap in any of
                // them is a business-rule error. Only the token pair further down raises
                // TokenException.
                case TipoECommerce.TrayCommerce:
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.ConsumerKeyTrayCommerce))
                        throw new RegraDeNegocioException("Chave não configurada! Vá para o configurador do e-commerce e informe a chave de sua loja Tray Commerce.");
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.ConsumerSecretTrayCommerce))
                        throw new RegraDeNegocioException("Chave Secreta não configurada! Vá para o configurador do e-commerce e informe a chave secreta de sua loja Tray Commerce.");
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.Code))
                        throw new RegraDeNegocioException("Code não configurado! Vá para o configurador do e-commerce e informe o code de sua loja Tray Commerce.");
                    // Both tokens must be present. An access token without a refresh token, or the
                    // reverse, still counts as not configured.
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.AccessTokenTrayCommerce) || string.IsNullOrWhiteSpace(eCommerceConfiguracao.RefreshTokenTrayCommerce))
                        throw new Excecao.TokenException("Token não configurado. Selecione confirmar para gerar o token agora.");
                    break;
                // Both LojaIntegrada keys are required. The WebService value that the
                // LojaIntegrada adapter also receives is not checked here.
                case TipoECommerce.LojaIntegrada:
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.ChaveAPILojaIntegrada))
                        throw new RegraDeNegocioException("Chave de API não configurada! Vá para o configurador do e-commerce e informe a chave de API de sua Loja Integrada.");
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.ChaveAplicacaoLojaIntegrada))
                        throw new RegraDeNegocioException("Chave de Aplicação não configurada! Vá para o configurador do e-commerce e informe a chave de aplicação de sua Loja Integrada.");
                    break;
                // Only the token is required. TipoAmbienteDoocaCommerce, the other value handed to
                // the Dooca adapter, has no check.
                case TipoECommerce.DoocaCommerce:
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.TokenDoocaCommerce))
                        throw new RegraDeNegocioException("Token não configurado! Vá para o configurador do e-commerce e informe o Token de sua loja Dooca Commerce.");
                    break;
                // MagaZord requires a token and a password. Its WebService value is passed to the
                // adapter without a check.
                case TipoECommerce.MagaZord:
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.TokenMagaZord))
                        throw new RegraDeNegocioException("Token não configurado! Vá para o configurador do e-commerce e informe o token de sua loja MagaZord.");
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.SenhaMagaZord))
                        throw new RegraDeNegocioException("Senha não configurada! Vá para o configurador do e-commerce e informe a senha de sua loja MagaZord.");
                    break;
                // The App ID, client secret and redirect URL are checked first, each with a
                // business-rule error. The token pair is checked last, so TokenException appears
                // only once all three are filled.
                case TipoECommerce.MercadoLivre:
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.AppIDMercadoLivre))
                        throw new RegraDeNegocioException("App ID não configurado! Vá para o configurador do e-commerce e informe o App ID de sua loja Mercado Livre.");
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.ClientSecretMercadoLivre))
                        throw new RegraDeNegocioException("Client Secret não configurado! Vá para o configurador do e-commerce e informe o Client Secret de sua loja Mercado Livre.");
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.UrlRedirecionamentoMercadoLivre))
                        throw new RegraDeNegocioException("Url de redirecionamento não configurada! Vá para o configurador do e-commerce e informe a url de redirecionamento de sua loja Mercado Livre.");
                    if(string.IsNullOrWhiteSpace(eCommerceConfiguracao.AccessTokenMercadoLivre) || string.IsNullOrWhiteSpace(eCommerceConfiguracao.RefreshTokenMercadoLivre))
                        throw new Excecao.TokenException("Token não configurado. Selecione confirmar para gerar o token agora.");
                    break;
                // Only the API key is checked. Every AnotaMeuPedido operation later goes through
                // the entity converter and the delivery integration.
                case TipoECommerce.AnotaMeuPedido:
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.ChaveAPIAnotaMeuPedido))
                        throw new RegraDeNegocioException("Chave de API não configurada! Vá para o configurador do e-commerce e informe a chave de API de sua loja Anota Meu Pedido.");
                    break;
                // Hub2b has six checks in this order: client ID, client secret, login, password,
                // token, tenant ID. An empty token here raises RegraDeNegocioException, not
                // TokenException, even though GerarTokenAcesso has a Hub2b case. IDTenantHub2b is
                // numeric, and zero means unset.
                case TipoECommerce.Hub2b:
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.ClientIDHub2b))
                        throw new RegraDeNegocioException("Client ID não configurado! Vá para o configurador do e-commerce e informe o Client ID de sua conta Hub2b.");
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.ClientSecretHub2b))
                        throw new RegraDeNegocioException("Client Secret não configurado! Vá para o configurador do e-commerce e informe o Client Secret de sua conta Hub2b.");
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.LoginHub2b))
                        throw new RegraDeNegocioException("Login não configurado! Vá para o configurador do e-commerce e informe o Login de sua conta Hub2b.");
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.SenhaHub2b))
                        throw new RegraDeNegocioException("Senha não configurada! Vá para o configurador do e-commerce e informe a Senha da sua conta Hub2b.");
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.TokenHub2b))
                        throw new RegraDeNegocioException("Token não configurado! Vá para o configurador do e-commerce e informe o Token da sua conta Hub2b.");
                    if (eCommerceConfiguracao.IDTenantHub2b == 0)
                        throw new RegraDeNegocioException("ID Tenant não configurado! Vá para o configurador do e-commerce e informe o ID Tenant da sua conta Hub2b.");
                    break;
                // VNDA is the only type in this switch that requires WebService to be filled.
                case TipoECommerce.VNDA:
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.TokenVNDA))
                        throw new RegraDeNegocioException("Token não configurado! Vá para o configurador do e-commerce e informe o token de sua loja VNDA.");
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.WebService))
                        throw new RegraDeNegocioException("URL do WebService não configurado! Vá para o configurador do e-commerce e informe a URL do WebService de sua loja VNDA.");
                    break;
                // Mercos needs both an application token and a company token. Any other type not
                // listed above reaches the end of the switch with no validation at all.
                case TipoECommerce.Mercos:
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.ApplicationTokenMercos))
                        throw new RegraDeNegocioException("Application Token não configurado! Vá para o configurador do e-commerce e informe o Application Token de sua loja Mercos.");
                    if (string.IsNullOrWhiteSpace(eCommerceConfiguracao.CompanyTokenMercos))
                        throw new RegraDeNegocioException("Company Token não configurado! Vá para o configurador do e-commerce e informe o Company Token de sua loja Mercos.");
                    break;
            }
        }
        /// <summary>
        /// Gera token
        /// </summary>
        public static ECommerceConfiguracao GerarTokenAcesso(ECommerceConfiguracao eCommerceConfiguracao)
        {
            // Static, so it runs without the constructor's checks, which would otherwise throw
            // TokenException on an empty token. Only NuvemShop, TrayCommerce, MercadoLivre and
            // Hub2b reach an adapter. Every other type gets back the same configuration reference
            // it passed in. Callers should use the returned configuration, for example to
            // construct ECommerces afterwards.
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.NuvemShop:
                    // The NuvemShop adapter is built from the user ID, company abbreviation, email
                    // and current token. It then receives the whole configuration and returns the
                    // one that replaces the local variable.
                    eCommerceConfiguracao = new NuvemShop.NuvemShop(
                          eCommerceConfiguracao.UserIDNuvemShop
                        , eCommerceConfiguracao.AbreviaturaEmpresa
                        , eCommerceConfiguracao.EmailEmpresa
                        , eCommerceConfiguracao.TokenNuvemShop)
                        .GeraTokenAcesso(eCommerceConfiguracao);
                    break;

                case TipoECommerce.TrayCommerce:
                    // The Tray adapter is built with the current access token, which may be empty
                    // at this point because nothing has validated it. It is then given the full
                    // configuration to produce the updated one.
                    eCommerceConfiguracao = new TrayCommerce.TrayCommerce(
                          eCommerceConfiguracao.WebService
                        , eCommerceConfiguracao.AccessTokenTrayCommerce)
                        .GeraTokenAcesso(eCommerceConfiguracao);
                    break;
                case TipoECommerce.MercadoLivre:
                    // The MercadoLivre and Hub2b adapters take the whole configuration in their
                    // constructor, so their GeraTokenAcesso call needs no argument.
                    eCommerceConfiguracao = new MercadoLivre.MercadoLivre(eCommerceConfiguracao)
                        .GeraTokenAcesso();
                    break;
                case TipoECommerce.Hub2b:
                    eCommerceConfiguracao = new Hub2b.Hub2b(eCommerceConfiguracao)
                        .GeraTokenAcesso();
                    break;
            }
            // For a type without a case this is the argument itself, returned unchanged.
            return eCommerceConfiguracao;
        }
        /// <summary>
        /// Integra a grade
        /// </summary>
        public Grade IntegrarGrade(Grade grade)
        {
            // Grade integration exists only for LojaIntegrada and DoocaCommerce. For every other
            // type the grade passed in comes back as the same reference, with no remote call.
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.LojaIntegrada:
                    // A new adapter is built on each call from the stored WebService and both
                    // keys. No adapter is kept between calls, here or in any method below.
                    grade = new LojaIntegrada.LojaIntegrada(eCommerceConfiguracao.WebService, eCommerceConfiguracao.ChaveAPILojaIntegrada, eCommerceConfiguracao.ChaveAplicacaoLojaIntegrada)
                        .IntegrarGrade(grade);
                    break;
                case TipoECommerce.DoocaCommerce:
                    // The Dooca adapter needs only the environment type and the token, unlike most
                    // others, which also take WebService.
                    grade = new DoocaCommerce.DoocaCommerce(eCommerceConfiguracao.TipoAmbienteDoocaCommerce, eCommerceConfiguracao.TokenDoocaCommerce)
                        .IntegrarGrade(grade);
                    break;
            }
            return grade;
        }

        /// <summary>
        /// Retorna Grades
        /// </summary>
        public GradeRetorno RetornaGrades(GradeFiltros gradeFiltros)
        {
            // Starts as an empty result, so a type without a case returns a non-null GradeRetorno
            // instead of null.
            GradeRetorno gradeRetorno = new GradeRetorno();
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.LojaIntegrada:
                    // The filters are forwarded as received. Paging or matching rules, if any,
                    // live in the adapter.
                    gradeRetorno = new LojaIntegrada.LojaIntegrada(eCommerceConfiguracao.WebService, eCommerceConfiguracao.ChaveAPILojaIntegrada, eCommerceConfiguracao.ChaveAplicacaoLojaIntegrada)
                        .RetornaGrades(gradeFiltros);
                    break;
                case TipoECommerce.DoocaCommerce:
                    gradeRetorno = new DoocaCommerce.DoocaCommerce(eCommerceConfiguracao.TipoAmbienteDoocaCommerce, eCommerceConfiguracao.TokenDoocaCommerce)
                        .RetornaGrades(gradeFiltros);
                    break;
            }
            return gradeRetorno;
        }
        /// <summary>
        /// Retorna grade tipo
        /// </summary>
        public GradeTipoRetorno RetornaVariacoes(GradeTipoFiltros gradeTipoFiltros)
        {
            // Starts as an empty result, so a type without a case returns an empty
            // GradeTipoRetorno.
            GradeTipoRetorno gradeTipoRetorno = new GradeTipoRetorno();
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.LojaIntegrada:
                    // Although the public method is named after variations, both adapters are
                    // asked for grade types through RetornaGradeTipos.
                    gradeTipoRetorno = new LojaIntegrada.LojaIntegrada(eCommerceConfiguracao.WebService, eCommerceConfiguracao.ChaveAPILojaIntegrada, eCommerceConfiguracao.ChaveAplicacaoLojaIntegrada)
                        .RetornaGradeTipos(gradeTipoFiltros);
                    break;
                case TipoECommerce.DoocaCommerce:
                    gradeTipoRetorno = new DoocaCommerce.DoocaCommerce(eCommerceConfiguracao.TipoAmbienteDoocaCommerce, eCommerceConfiguracao.TokenDoocaCommerce)
                        .RetornaGradeTipos(gradeTipoFiltros);
                    break;
            }
            return gradeTipoRetorno;
        }
        /// <summary>
        /// Integra produto
        /// </summary>
        public Produto IntegrarProduto(Produto produto)
        {
            // Every type that the constructor validates has a case here, so for those types the
            // product always passes through an adapter. The first six adapters receive the
            // configuration as a second argument. MercadoLivre, Hub2b, VNDA and Mercos instead get
            // it through their constructor.
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.NuvemShop:
                    // The product passed in is replaced by whatever the adapter returns, so the
                    // caller should use the return value rather than its original reference.
                    produto = new NuvemShop.NuvemShop(
                          eCommerceConfiguracao.UserIDNuvemShop
                        , eCommerceConfiguracao.AbreviaturaEmpresa
                        , eCommerceConfiguracao.EmailEmpresa
                        , eCommerceConfiguracao.TokenNuvemShop)
                        .IntegrarProduto(produto, eCommerceConfiguracao);
                    break;

                case TipoECommerce.Magento_2_0:
                    // Magento authenticates with the stored login and password against WebService
                    // for each call.
                    produto = new Magento_2_0.Magento_2_0(
                          eCommerceConfiguracao.WebService
                        , eCommerceConfiguracao.LoginMagento
                        , eCommerceConfiguracao.SenhaMagento)
                        .IntegrarProduto(produto, eCommerceConfiguracao);
                    break;

                case TipoECommerce.TrayCommerce:
                    produto = new TrayCommerce.TrayCommerce(
                          eCommerceConfiguracao.WebService
                        , eCommerceConfiguracao.AccessTokenTrayCommerce)
                        .IntegrarProduto(produto, eCommerceConfiguracao);
                    break;

                case TipoECommerce.LojaIntegrada:
                    produto = new LojaIntegrada.LojaIntegrada(eCommerceConfiguracao.WebService, eCommerceConfiguracao.ChaveAPILojaIntegrada, eCommerceConfiguracao.ChaveAplicacaoLojaIntegrada)
                        .IntegrarProduto(produto, eCommerceConfiguracao);
                    break;

                case TipoECommerce.DoocaCommerce:
                    produto = new DoocaCommerce.DoocaCommerce(eCommerceConfiguracao.TipoAmbienteDoocaCommerce, eCommerceConfiguracao.TokenDoocaCommerce)
                        .IntegrarProduto(produto, eCommerceConfiguracao);
                    break;

                case TipoECommerce.MagaZord:
                    produto = new MagaZord.MagaZord(eCommerceConfiguracao.WebService, eCommerceConfiguracao.TokenMagaZord, eCommerceConfiguracao.SenhaMagaZord)
                        .IntegrarProduto(produto, eCommerceConfiguracao);
                    break;

                case TipoECommerce.MercadoLivre:
                    produto = new MercadoLivre.MercadoLivre(eCommerceConfiguracao)
                        .IntegrarProduto(produto);
                    break;

                case TipoECommerce.AnotaMeuPedido:
                    // The converter is bound once to this configuration and the delivery type. The
                    // same instance is then used for the forward conversion, the delivery
                    // configuration and the reverse conversion. The TipoECommerce alias at the top
                    // names this same delivery enum, so the switch and this argument use one type.
                    ECommercesConversorEntidades.ECommercesConversorEntidades eCommercesConversorEntidades =
                        new ECommercesConversorEntidades.ECommercesConversorEntidades()
                            .asECommerce(eCommerceConfiguracao, ECommercesDelivery.Entidades.TipoECommerce.AnotaMeuPedido);
                    // The local product is converted into the delivery model, with null as the
                    // first argument.
                    ECommercesDelivery.Entidades.Produto produtoDelivery = eCommercesConversorEntidades.RetornaProdutoDelivery(null, produto);
                    // The delivery integration is constructed from a configuration the converter
                    // derives, not from eCommerceConfiguracao directly.
                    produtoDelivery = new ECommercesDelivery.ECommercesDelivery(eCommercesConversorEntidades.RetornaConfiguracaoECommerceDelivery())
                        .IntegrarProduto(produtoDelivery);
                    // The reverse conversion receives both the product that was sent and the
                    // delivery result, and its output is what the caller gets back.
                    produto = eCommercesConversorEntidades.RetornaProduto(produto, produtoDelivery);
                    break;

                case TipoECommerce.Hub2b:
                    // Hub2b, VNDA and Mercos each receive the whole configuration and read their
                    // own credentials from it.
                    produto = new Hub2b.Hub2b(eCommerceConfiguracao)
                        .IntegrarProduto(produto);
                    break;

                case TipoECommerce.VNDA:
                    produto = new Vnda.Vnda(eCommerceConfiguracao)
                        .IntegrarProduto(produto);
                    break;

                case TipoECommerce.Mercos:
                    produto = new Mercos.Mercos(eCommerceConfiguracao)
                        .IntegrarProduto(produto);
                    break;
            }
            return produto;
        }
        /// <summary>
        /// Integra nota
        /// </summary>
        public Nota IntegrarNota(Nota nota)
        {
            // Invoices are sent only for TrayCommerce and Mercos. Any other type returns nota
            // unchanged and makes no call.
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.TrayCommerce:
                    // Tray uses only WebService and the access token here, plus the full
                    // configuration passed with the invoice.
                    nota = new TrayCommerce.TrayCommerce(
                          eCommerceConfiguracao.WebService
                        , eCommerceConfiguracao.AccessTokenTrayCommerce)
                        .IntegrarNota(nota, eCommerceConfiguracao);
                    break;
                case TipoECommerce.Mercos:
                    nota = new Mercos.Mercos(eCommerceConfiguracao)
                        .IntegrarNota(nota);
                    break;
            }
            return nota;
        }
        /// <summary>
        /// Integra titulo
        /// </summary>
        public Titulo IntegrarTitulo(Titulo titulo)
        {
            // Only Mercos integrates titles. For any other type the title passed in is returned as
            // is.
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.Mercos:
                    titulo = new Mercos.Mercos(eCommerceConfiguracao)
                        .IntegrarTitulo(titulo);
                    break;
            }
            return titulo;
        }
        /// <summary>
        /// Atualiza situação de um pedido
        /// </summary>
        public void IntegrarPedido(Pedido pedido)
        {
            // Returns nothing. Only TrayCommerce sends the order, and every other type does
            // nothing, so the caller cannot tell from the result whether an update happened.
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.TrayCommerce:
                    new TrayCommerce.TrayCommerce(
                          eCommerceConfiguracao.WebService
                        , eCommerceConfiguracao.AccessTokenTrayCommerce)
                        .IntegrarPedido(pedido, eCommerceConfiguracao);
                    break;
            }
        }
        /// <summary>
        /// Retorna status do pedido
        /// </summary>
        public int? RetornaStatusPedido(Pedido pedido)
        {
            // pedido is dereferenced only in the TrayCommerce case, and only its Id is sent. A
            // null pedido therefore passes for every other type.
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.TrayCommerce:
                    return new TrayCommerce.TrayCommerce(
                          eCommerceConfiguracao.WebService
                        , eCommerceConfiguracao.AccessTokenTrayCommerce)
                        .RetornaStatusPedido(pedido.Id);
            }
            // Every type other than TrayCommerce gets null.
            return default(int?);
        }
        /// <summary>
        /// Integra imagem do produto
        /// </summary>
        public ProdutoImagem IntegrarImagemProduto(ProdutoImagem imagem, string codigoProdutoIntegracao)
        {
            // The method returns the imagem reference it was given for every type. The NuvemShop
            // call is made for its effect, and no value from it is assigned.
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.NuvemShop:
                    // NuvemShop receives the image together with the platform's product code,
                    // which identifies the product the image belongs to.
                    new NuvemShop.NuvemShop(
                          eCommerceConfiguracao.UserIDNuvemShop
                        , eCommerceConfiguracao.AbreviaturaEmpresa
                        , eCommerceConfiguracao.EmailEmpresa
                        , eCommerceConfiguracao.TokenNuvemShop)
                        .IntegrarImagemProduto(imagem, codigoProdutoIntegracao);
                    break;

                // Magento, TrayCommerce and LojaIntegrada have explicit cases that do nothing. For
                // them, as for types with no case, no request is made.
                case TipoECommerce.Magento_2_0:
                    break;

                case TipoECommerce.TrayCommerce:
                    break;

                case TipoECommerce.LojaIntegrada:
                    break;
            }
            return imagem;
        }
        /// <summary>
        /// Retorna produtos
        /// </summary>
        public ProdutoIntegradoRetorno RetornaProdutos(ProdutoIntegradoFiltros produtoIntegradoFiltros)
        {
            // Starts as an empty result, which is what any type outside the cases below receives.
            ProdutoIntegradoRetorno produtoIntegradoRetorno = new ProdutoIntegradoRetorno();
            switch (eCommerceConfiguracao.Tipo)
            {
                // NuvemShop, Magento, Tray, LojaIntegrada, Dooca and MagaZord are built from
                // individual settings. The later cases are built from the whole configuration.
                case TipoECommerce.NuvemShop:
                    produtoIntegradoRetorno = new NuvemShop.NuvemShop(
                          eCommerceConfiguracao.UserIDNuvemShop
                        , eCommerceConfiguracao.AbreviaturaEmpresa
                        , eCommerceConfiguracao.EmailEmpresa
                        , eCommerceConfiguracao.TokenNuvemShop)
                        .RetornaProdutos(produtoIntegradoFiltros);
                    break;

                case TipoECommerce.Magento_2_0:
                    produtoIntegradoRetorno = new Magento_2_0.Magento_2_0(
                          eCommerceConfiguracao.WebService
                        , eCommerceConfiguracao.LoginMagento
                        , eCommerceConfiguracao.SenhaMagento)
                        .RetornaProdutos(produtoIntegradoFiltros);
                    break;

                case TipoECommerce.TrayCommerce:
                    produtoIntegradoRetorno = new TrayCommerce.TrayCommerce(
                          eCommerceConfiguracao.WebService
                        , eCommerceConfiguracao.AccessTokenTrayCommerce)
                        .RetornaProdutos(produtoIntegradoFiltros);
                    break;

                case TipoECommerce.LojaIntegrada:
                    produtoIntegradoRetorno = new LojaIntegrada.LojaIntegrada(eCommerceConfiguracao.WebService, eCommerceConfiguracao.ChaveAPILojaIntegrada, eCommerceConfiguracao.ChaveAplicacaoLojaIntegrada)
                        .RetornaProdutos(produtoIntegradoFiltros);
                    break;

                case TipoECommerce.DoocaCommerce:
                    produtoIntegradoRetorno = new DoocaCommerce.DoocaCommerce(eCommerceConfiguracao.TipoAmbienteDoocaCommerce, eCommerceConfiguracao.TokenDoocaCommerce)
                        .RetornaProdutos(produtoIntegradoFiltros);
                    break;

                case TipoECommerce.MagaZord:
                    produtoIntegradoRetorno = new MagaZord.MagaZord(eCommerceConfiguracao.WebService, eCommerceConfiguracao.TokenMagaZord, eCommerceConfiguracao.SenhaMagaZord)
                        .RetornaProdutos(produtoIntegradoFiltros);
                    break;

                case TipoECommerce.MercadoLivre:
                    produtoIntegradoRetorno = new MercadoLivre.MercadoLivre(eCommerceConfiguracao)
                        .RetornaProdutos(produtoIntegradoFiltros);
                    break;

                case TipoECommerce.AnotaMeuPedido:
                    // AnotaMeuPedido takes a three-step route. The local filters are converted to
                    // delivery filters, the delivery integration fetches a plain list, and the
                    // converter turns that list into the paged result type.
                    ECommercesConversorEntidades.ECommercesConversorEntidades eCommercesConversorEntidades = 
                        new ECommercesConversorEntidades.ECommercesConversorEntidades()
                            .asECommerce(eCommerceConfiguracao, ECommercesDelivery.Entidades.TipoECommerce.AnotaMeuPedido);
                    // Delivery filters are derived from the caller's filters. The original filters
                    // are still used below for paging.
                    ECommercesDelivery.Entidades.ProdutoIntegradoFiltros filtros = eCommercesConversorEntidades.RetornaProdutoDeliveryIntegradoFiltros(produtoIntegradoFiltros);
                    List<ECommercesDelivery.Entidades.ProdutoIntegrado> produtosDelivery = new ECommercesDelivery.ECommercesDelivery(eCommercesConversorEntidades.RetornaConfiguracaoECommerceDelivery())
                        .RetornaProdutos(filtros);
                    // The current page and the records per page from the original filters are
                    // passed with the delivery list. The converter therefore receives the paging
                    // values alongside the products, since the delivery call returns a List rather
                    // than a paged result.
                    produtoIntegradoRetorno = eCommercesConversorEntidades.RetornaProdutosIntegrados(produtosDelivery, produtoIntegradoFiltros.PaginaCorrente, produtoIntegradoFiltros.RegistrosPorPagina);
                    break;

                case TipoECommerce.Hub2b:
                    produtoIntegradoRetorno = new Hub2b.Hub2b(eCommerceConfiguracao)
                        .RetornaProdutos(produtoIntegradoFiltros);
                    break;

                case TipoECommerce.VNDA:
                    produtoIntegradoRetorno = new Vnda.Vnda(eCommerceConfiguracao)
                        .RetornaProdutos(produtoIntegradoFiltros);
                    break;

                case TipoECommerce.Mercos:
                    produtoIntegradoRetorno = new Mercos.Mercos(eCommerceConfiguracao)
                        .RetornaProdutos(produtoIntegradoFiltros);
                    break;
            }
            return produtoIntegradoRetorno;
        }
        /// <summary>
        /// Retorna produtos
        /// </summary>
        public ProdutoIntegradoRetorno RetornaProduto(string codigoProdutoIntegracao)
        {
            // Looks up a single product by its platform code. Only MercadoLivre and NuvemShop are
            // handled; other types get an empty result.
            ProdutoIntegradoRetorno produtoIntegradoRetorno = new ProdutoIntegradoRetorno();
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.MercadoLivre:
                    // MercadoLivre has a dedicated single-product lookup that takes the code
                    // directly.
                    produtoIntegradoRetorno = new MercadoLivre.MercadoLivre(eCommerceConfiguracao)
                        .RetornaProduto(codigoProdutoIntegracao);
                    break;
                case TipoECommerce.NuvemShop:
                    // NuvemShop has no single lookup here. The general listing is called with a
                    // filter whose only set field is SKU, so the code is matched as an SKU and
                    // every other filter keeps its default.
                    produtoIntegradoRetorno = new NuvemShop.NuvemShop(
                          eCommerceConfiguracao.UserIDNuvemShop
                        , eCommerceConfiguracao.AbreviaturaEmpresa
                        , eCommerceConfiguracao.EmailEmpresa
                        , eCommerceConfiguracao.TokenNuvemShop)
                        .RetornaProdutos(new ProdutoIntegradoFiltros() { SKU = codigoProdutoIntegracao });
                    break;
            }
            return produtoIntegradoRetorno;
        }
        /// <summary>
        /// Retorna pedidos
        /// </summary>
        public PedidoRetorno RetornaPedidos(PedidoFiltros pedidoFiltros)
        {
            // Starts as an empty result for types without a case. Every type validated by the
            // constructor has one here.
            PedidoRetorno pedidoRetorno = new PedidoRetorno();
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.NuvemShop:
                    pedidoRetorno = new NuvemShop.NuvemShop(
                          eCommerceConfiguracao.UserIDNuvemShop
                        , eCommerceConfiguracao.AbreviaturaEmpresa
                        , eCommerceConfiguracao.EmailEmpresa
                        , eCommerceConfiguracao.TokenNuvemShop)
                        .RetornaPedidos(pedidoFiltros);
                    break;

                case TipoECommerce.Magento_2_0:
                    pedidoRetorno = new Magento_2_0.Magento_2_0(
                          eCommerceConfiguracao.WebService
                        , eCommerceConfiguracao.LoginMagento
                        , eCommerceConfiguracao.SenhaMagento)
                        .RetornaPedidos(pedidoFiltros);
                    break;

                case TipoECommerce.TrayCommerce:
                    pedidoRetorno = new TrayCommerce.TrayCommerce(
                          eCommerceConfiguracao.WebService
                        , eCommerceConfiguracao.AccessTokenTrayCommerce)
                        .RetornaPedidos(pedidoFiltros);
                    break;

                case TipoECommerce.LojaIntegrada:
                    pedidoRetorno = new LojaIntegrada.LojaIntegrada(eCommerceConfiguracao.WebService, eCommerceConfiguracao.ChaveAPILojaIntegrada, eCommerceConfiguracao.ChaveAplicacaoLojaIntegrada)
                        .RetornaPedidos(pedidoFiltros);
                    break;

                case TipoECommerce.DoocaCommerce:
                    pedidoRetorno = new DoocaCommerce.DoocaCommerce(eCommerceConfiguracao.TipoAmbienteDoocaCommerce, eCommerceConfiguracao.TokenDoocaCommerce)
                        .RetornaPedidos(pedidoFiltros);
                    break;

                case TipoECommerce.MagaZord:
                    pedidoRetorno = new MagaZord.MagaZord(eCommerceConfiguracao.WebService, eCommerceConfiguracao.TokenMagaZord, eCommerceConfiguracao.SenhaMagaZord)
                        .RetornaPedidos(pedidoFiltros);
                    break;

                case TipoECommerce.MercadoLivre:
                    pedidoRetorno = new MercadoLivre.MercadoLivre(eCommerceConfiguracao)
                        .RetornaPedidos(pedidoFiltros);
                    break;

                case TipoECommerce.AnotaMeuPedido:
                    // Same three-step delivery route as for products: convert the filters, fetch
                    // the delivery list, then convert back into the local result.
                    ECommercesConversorEntidades.ECommercesConversorEntidades eCommercesConversorEntidades =
                        new ECommercesConversorEntidades.ECommercesConversorEntidades()
                            .asECommerce(eCommerceConfiguracao, ECommercesDelivery.Entidades.TipoECommerce.AnotaMeuPedido);
                    ECommercesDelivery.Entidades.PedidoFiltros filtros = eCommercesConversorEntidades.RetornaPedidoDeliveryFiltros(pedidoFiltros);
                    List<ECommercesDelivery.Entidades.Pedido> pedidos = new ECommercesDelivery.ECommercesDelivery(eCommercesConversorEntidades.RetornaConfiguracaoECommerceDelivery())
                        .RetornaPedidos(filtros);
                    // The reverse conversion receives the original filters alongside the delivery
                    // orders, so the local filter values are available when the result is built.
                    pedidoRetorno = eCommercesConversorEntidades.RetornaPedidos(pedidoFiltros, pedidos);
                    break;

                case TipoECommerce.Hub2b:
                    pedidoRetorno = new Hub2b.Hub2b(eCommerceConfiguracao)
                        .RetornaPedidos(pedidoFiltros);
                    break;

                case TipoECommerce.VNDA:
                    pedidoRetorno = new Vnda.Vnda(eCommerceConfiguracao)
                        .RetornaPedidos(pedidoFiltros);
                    break;

                case TipoECommerce.Mercos:
                    pedidoRetorno = new Mercos.Mercos(eCommerceConfiguracao)
                        .RetornaPedidos(pedidoFiltros);
                    break;
            }
            return pedidoRetorno;
        }
        /// <summary>
        /// Retorna pedido
        /// </summary>
        public Pedido RetornaPedido(PedidoFiltros filtros, string clienteCPFCPNJ)
        {
            // Starts as an empty Pedido, which is also returned when the AnotaMeuPedido search
            // below finds no match.
            Pedido pedido = new Pedido();
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.NuvemShop:
                    // NuvemShop looks the order up from the filters alone. clienteCPFCPNJ is
                    // ignored here, as in every case except Magento.
                    pedido = new NuvemShop.NuvemShop(
                          eCommerceConfiguracao.UserIDNuvemShop
                        , eCommerceConfiguracao.AbreviaturaEmpresa
                        , eCommerceConfiguracao.EmailEmpresa
                        , eCommerceConfiguracao.TokenNuvemShop)
                        .RetornaPedido(filtros);
                    break;

                case TipoECommerce.Magento_2_0:
                    // Magento is the only platform that also receives the customer document
                    // number.
                    pedido = new Magento_2_0.Magento_2_0(
                          eCommerceConfiguracao.WebService
                        , eCommerceConfiguracao.LoginMagento
                        , eCommerceConfiguracao.SenhaMagento)
                        .RetornaPedido(filtros, clienteCPFCPNJ);
                    break;

                case TipoECommerce.TrayCommerce:
                    pedido = new TrayCommerce.TrayCommerce(
                          eCommerceConfiguracao.WebService
                        , eCommerceConfiguracao.AccessTokenTrayCommerce)
                        .RetornaPedido(filtros);
                    break;

                case TipoECommerce.LojaIntegrada:
                    pedido = new LojaIntegrada.LojaIntegrada(eCommerceConfiguracao.WebService, eCommerceConfiguracao.ChaveAPILojaIntegrada, eCommerceConfiguracao.ChaveAplicacaoLojaIntegrada)
                        .RetornaPedido(filtros);
                    break;

                case TipoECommerce.DoocaCommerce:
                    pedido = new DoocaCommerce.DoocaCommerce(eCommerceConfiguracao.TipoAmbienteDoocaCommerce, eCommerceConfiguracao.TokenDoocaCommerce)
                        .RetornaPedido(filtros);
                    break;

                case TipoECommerce.MagaZord:
                    pedido = new MagaZord.MagaZord(eCommerceConfiguracao.WebService, eCommerceConfiguracao.TokenMagaZord, eCommerceConfiguracao.SenhaMagaZord)
                        .RetornaPedido(filtros);
                    break;

                case TipoECommerce.MercadoLivre:
                    pedido = new MercadoLivre.MercadoLivre(eCommerceConfiguracao)
                        .RetornaPedido(filtros);
                    break;

                case TipoECommerce.AnotaMeuPedido:
                    // The delivery integration has no single-order lookup here. The order list is
                    // fetched with the converted filters and then searched locally.
                    ECommercesConversorEntidades.ECommercesConversorEntidades eCommercesConversorEntidades =
                        new ECommercesConversorEntidades.ECommercesConversorEntidades()
                            .asECommerce(eCommerceConfiguracao, ECommercesDelivery.Entidades.TipoECommerce.AnotaMeuPedido);
                    ECommercesDelivery.Entidades.PedidoFiltros filtrosDelivery = eCommercesConversorEntidades.RetornaPedidoDeliveryFiltros(filtros);
                    List<ECommercesDelivery.Entidades.Pedido> pedidosDelivery = new ECommercesDelivery.ECommercesDelivery(eCommercesConversorEntidades.RetornaConfiguracaoECommerceDelivery())
                        .RetornaPedidos(filtrosDelivery);
                    // Picks the first delivery order whose integration code equals
                    // filtros.CodigoPedido. For example, with orders coded "A1" and "B2" and
                    // CodigoPedido "B2", the second order is chosen. If two orders share a code,
                    // the first one wins.
                    ECommercesDelivery.Entidades.Pedido pedidoDelivery = pedidosDelivery.Where(x => x.CodPedidoIntegracao == filtros.CodigoPedido)
                        .FirstOrDefault();
                    // When nothing matches, the empty Pedido created above is returned instead of
                    // null.
                    if (pedidoDelivery != null)
                        pedido = eCommercesConversorEntidades.RetornaPedido(pedidoDelivery);
                    break;

                case TipoECommerce.Hub2b:
                    pedido = new Hub2b.Hub2b(eCommerceConfiguracao)
                        .RetornaPedido(filtros);
                    break;

                case TipoECommerce.VNDA:
                    pedido = new Vnda.Vnda(eCommerceConfiguracao)
                        .RetornaPedido(filtros);
                    break;

                case TipoECommerce.Mercos:
                    pedido = new Mercos.Mercos(eCommerceConfiguracao)
                        .RetornaPedido(filtros);
                    break;
            }
            return pedido;
        }
        /// <summary>
        /// Retorna novo usuário teste para integração mobile
        /// </summary>
        public UsuarioTeste GeraUsuarioTeste()
        {
            // Test users exist only for MercadoLivre. Other types return an empty UsuarioTeste
            // created here.
            UsuarioTeste usuarioTeste = new UsuarioTeste();
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.MercadoLivre:
                    usuarioTeste = new MercadoLivre.MercadoLivre(eCommerceConfiguracao)
                        .GeraUsuarioTeste();
                    break;
            }
            return usuarioTeste;
        }
        /// <summary>
        /// Retorna Categorias
        /// </summary>
        public List<Categoria> RetornaCategorias(string categoria = "")
        {
            // categoria defaults to an empty string. Only MercadoLivre and MagaZord forward it;
            // Tray and Mercos ignore it and return their full category lists.
            List<Categoria> categorias = new List<Categoria>();
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.MercadoLivre:
                    categorias = new MercadoLivre.MercadoLivre(eCommerceConfiguracao)
                        .RetornaCategorias(categoria);
                    break;
                case TipoECommerce.TrayCommerce:
                    // Tray's method is the singular RetornaCategoria, yet its result is stored as
                    // the category list.
                    categorias = new TrayCommerce.TrayCommerce(
                          eCommerceConfiguracao.WebService
                        , eCommerceConfiguracao.AccessTokenTrayCommerce)
                        .RetornaCategoria();
                    break;
                case TipoECommerce.Mercos:
                    categorias = new Mercos.Mercos(eCommerceConfiguracao)
                        .RetornaCategorias();
                    break;
                case TipoECommerce.MagaZord:
                    categorias = new MagaZord.MagaZord(eCommerceConfiguracao.WebService, eCommerceConfiguracao.TokenMagaZord, eCommerceConfiguracao.SenhaMagaZord)
                        .RetornaCategorias(categoria);
                    break;
            }
            return categorias;
        }
        /// <summary>
        /// Retorna Status
        /// </summary>
        public List<Status> RetornaStatus()
        {
            // Order statuses come only from TrayCommerce. Every other type gets an empty list,
            // never null.
            List<Status> status = new List<Status>();
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.TrayCommerce:
                    status = new TrayCommerce.TrayCommerce(
                          eCommerceConfiguracao.WebService
                        , eCommerceConfiguracao.AccessTokenTrayCommerce)
                        .RetornaStatus();
                    break;
            }
            return status;
        }
        /// <summary>
        /// Retorna Forma de Pagamento
        /// </summary>
        public List<FormaPagamento> RetornaFormasPagamento()
        {
            // Payment methods come only from TrayCommerce. Every other type gets an empty list.
            List<FormaPagamento> formaPagamentos = new List<FormaPagamento>();
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.TrayCommerce:
                    formaPagamentos = new TrayCommerce.TrayCommerce(
                          eCommerceConfiguracao.WebService
                        , eCommerceConfiguracao.AccessTokenTrayCommerce)
                        .RetornaFormasPagamento();
                    break;
            }
            return formaPagamentos;
        }
        /// <summary>
        /// Retorna Tabelas de Preços
        /// </summary>
        public List<TabelaPreco> RetornaTabelasPrecos()
        {
            // Price tables come only from Mercos. Every other type gets an empty list.
            List<TabelaPreco> tabelaPrecos = new List<TabelaPreco>();
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.Mercos:
                    tabelaPrecos = new Mercos.Mercos(eCommerceConfiguracao)
                        .RetornaTabelasPrecos();
                    break;
            }
            return tabelaPrecos;
        }
        /// <summary>
        /// Retorna Naturezas Operação
        /// </summary>
        public List<NaturezaOperacao> RetornaNaturezasOperacao()
        {
            // Operation types come only from Mercos. Every other type gets an empty list.
            List<NaturezaOperacao> naturezasOperacao = new List<NaturezaOperacao>();
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.Mercos:
                    naturezasOperacao = new Mercos.Mercos(eCommerceConfiguracao)
                        .RetornaNaturezasOperacao();
                    break;
            }
            return naturezasOperacao;
        }
        /// <summary>
        /// Retorna Funcionários
        /// </summary>
        public List<Funcionarios> RetornaFuncionarios()
        {
            // Employees come only from Mercos. Every other type gets an empty list.
            List<Funcionarios> funcionarios = new List<Funcionarios>();
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.Mercos:
                    funcionarios = new Mercos.Mercos(eCommerceConfiguracao)
                        .RetornaFuncionarios();
                    break;
            }
            return funcionarios;
        }
        /// <summary>
        /// Retorna categoria e caminho raiz
        /// </summary>
        public string RetornaCategoriaCaminhoRaiz(string categoria)
        {
            // Returns string.Empty for types other than MercadoLivre and MagaZord, so callers
            // should treat an empty path as "not available".
            string categoriaCaminhoRaiz = string.Empty;
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.MercadoLivre:
                    categoriaCaminhoRaiz = new MercadoLivre.MercadoLivre(eCommerceConfiguracao)
                        .RetornaCategoriaCaminhoRaiz(categoria);
                    break;
                case TipoECommerce.MagaZord:
                    categoriaCaminhoRaiz = new MagaZord.MagaZord(eCommerceConfiguracao.WebService, eCommerceConfiguracao.TokenMagaZord, eCommerceConfiguracao.SenhaMagaZord)
                        .RetornaCategoriaCaminhoRaiz(categoria);
                    break;
            }
            return categoriaCaminhoRaiz;
        }
        /// <summary>
        /// Retorna atributos de uma categoria
        /// </summary>
        public List<CategoriaAtributosRetorno> RetornaCategoriasAtributos(string categoria)
        {
            // Category attributes come only from MercadoLivre. Every other type gets an empty
            // list.
            List<CategoriaAtributosRetorno> categoriaAtributos = new List<CategoriaAtributosRetorno>();
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.MercadoLivre:
                    categoriaAtributos = new MercadoLivre.MercadoLivre(eCommerceConfiguracao)
                        .RetornaCategoriasAtributos(categoria);
                    break;
            }
            return categoriaAtributos;
        }
        /// <summary>
        /// Altera situação de um anuncio
        /// </summary>
        public void AlterarStatusAnuncio(string codigoProdutoIntegracao, string status)
        {
            // Only MercadoLivre listings can change status. For any other type the call returns
            // without doing anything or raising an error.
            switch (eCommerceConfiguracao.Tipo)
            {
                case TipoECommerce.MercadoLivre:
                    // The product code and the new status string go to the adapter unchanged.
                    // Which status values are accepted is decided there.
                    new MercadoLivre.MercadoLivre(eCommerceConfiguracao)
                        .AlterarStatusAnuncio(codigoProdutoIntegracao,status);
                    break;
            
            }
        }
    }
}
