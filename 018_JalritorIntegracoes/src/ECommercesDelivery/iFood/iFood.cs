/*
 * Front end for the iFood merchant API, used by the rest of the delivery integration. The
 * constructor sets the base URL and TLS. GeraTokenAcesso must run before the catalog and merchant
 * calls, because they send the token it stores in the shared configuration as a bearer header.
 * Product groups, products, orders and polling are delegated to Metodos helpers, each built on
 * demand from the same configuration. Most public methods hand WebException and business-rule
 * exceptions to iFoodHelper.TrataErro instead of letting them propagate directly.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommercesDelivery.Entidades;
using Jalritor.Integracoes.ECommercesDelivery.iFood.Model;
using Jalritor.Util.API;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood
{
    public class iFood
    {
        /// <summary>
        /// Holds the URL, credentials, merchant ID and token. The token written here reaches every
        /// Metodos helper, because each helper is built from this field.
        /// </summary>
        private ECommerceDeliveryConfiguracao _configuracao = null;

        public iFood(ECommerceDeliveryConfiguracao configuracao)
        {
            _configuracao = configuracao;
            // Overwrites any WebService value supplied by the caller.
            _configuracao.WebService = "https://merchant-api.ifood.com.br";

            // SecurityProtocol is process-wide, so this limits every ServicePointManager-based
            // connection in the process to TLS 1.2, not just the iFood calls.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
        }

        /// <summary>
        /// Requests a client-credentials token and stores it in the configuration it returns. A
        /// null reply leaves the previous token in place. Exceptions other than WebException and
        /// RegraDeNegocioException, such as deserialization failures, are not caught here.
        /// </summary>
        public ECommerceDeliveryConfiguracao GeraTokenAcesso()
        {
            try
            {
                var cadastroResponse = PostOAuth();
                if (cadastroResponse != null)
                {
                    // This exception is caught by the handler below in this same method, so an API
                    // error ends in TrataErro with the API's message.
                    if (cadastroResponse.error != null)
                        throw new RegraDeNegocioException(cadastroResponse.error.message);
                    else
                        _configuracao.TokenAcessoiFood = cadastroResponse.accessToken;
                }
            }
            catch (WebException e)
            {
                Metodos.iFoodHelper.TrataErro(e);
            }
            catch (RegraDeNegocioException ex)
            {
                Metodos.iFoodHelper.TrataErro(ex.Message, "");
            }
            return _configuracao;
        }

        /// <summary>
        /// Reads only the first status in the list. An empty or null list returns a LojaStatus with
        /// nothing filled in.
        /// </summary>
        public LojaStatus ConsultarStatusLoja()
        {
            LojaStatus retorno = new LojaStatus();

            try
            {
                var merchantStatus = GetMerchantStatus();
                if (merchantStatus?.Count > 0)
                {
                    var status = merchantStatus.FirstOrDefault();
                    retorno.Status = status.state;
                    if (status.message != null)
                    {
                        retorno.Descricao = status.message.title;
                        retorno.SubDescricao = status.message.subtitle;

                        foreach (var validation in status.validations)
                        {
                            retorno.Detalhes.Add(new LojaStatusDetalhes
                            {
                                SubDescricao = validation.message.title,
                                Razao = validation.message.subtitle,
                                Detalhes = validation.message.description
                            });
                        }
                    }
                }
            }
            catch (WebException e)
            {
                Metodos.iFoodHelper.TrataErro(e);
            }
            catch (RegraDeNegocioException ex)
            {
                Metodos.iFoodHelper.TrataErro(ex.Message, "");
            }
            catch (Exception ex)
            {
                Metodos.iFoodHelper.TrataErro(ex.Message, "");
            }

            return retorno;
        }

        /// <summary>
        /// Lists the catalogs marked AVAILABLE, ignoring case, as Catalogo objects. Any failure
        /// leaves the list empty.
        /// </summary>
        public List<Catalogo> RetornaCatagolos()
        {
            var catalogos = new List<Catalogo>();

            try
            {
                // Busca catálagos existentes no iFood
                var catalogsIFood = GetCatalogs();
                if (catalogsIFood != null)
                    catalogos = catalogsIFood
                        .Where(cat => cat.status.Equals("AVAILABLE", StringComparison.OrdinalIgnoreCase))
                        .Select(cat => new Catalogo { Cod = cat.catalogId, Descricao = string.Join(", ", cat.context) })
                        .ToList();
            }
            catch (WebException e)
            {
                Metodos.iFoodHelper.TrataErro(e);
            }
            catch (RegraDeNegocioException ex)
            {
                Metodos.iFoodHelper.TrataErro(ex.Message, "");
            }
            catch (Exception ex)
            {
                Metodos.iFoodHelper.TrataErro(ex.Message, "");
            }

            return catalogos;
        }

        #region Produto Grupo

        public void IntegrarProdutoGrupo(ProdutoGrupo produtoGrupo)
        {
            var categoria = new Metodos.Categoria(_configuracao);
            categoria.Integrar(produtoGrupo);
        }

        public List<ProdutoGrupo> RetornaProdutoGrupo(string codigoProdutoGrupoPaiIntegracao)
        {
            var categoria = new Metodos.Categoria(_configuracao);
            return categoria.Consultar(codigoProdutoGrupoPaiIntegracao);
        }

        #endregion

        #region Produto

        /// <summary>
        /// Runs the product upload as a chain. First the product is integrated and linked to the
        /// catalog. Then one complement group is created per option type and linked to the product.
        /// Finally each complement or pizza option is integrated as a product of its own and
        /// attached to its group. Each stage runs only while MensagemErro is empty, and the same
        /// object is returned with any error text.
        /// </summary>
        public Produto IntegrarProduto(Produto produtoDelivery)
        {
            var produto = new Metodos.Produto(_configuracao);
            produtoDelivery = produto.Integrar(produtoDelivery);

            // Vincula produto no catálogo
            if (string.IsNullOrWhiteSpace(produtoDelivery.MensagemErro) && !string.IsNullOrWhiteSpace(produtoDelivery.CodigoProdutoIntegracao))
            {
                produto.Vincular(produtoDelivery);

                // Integra Grupo de complementos do produto
                if (string.IsNullOrWhiteSpace(produtoDelivery.MensagemErro) && !string.IsNullOrWhiteSpace(produtoDelivery.CodigoProdutoGrupoIntegracao))
                {
                    var produtoGrupoComplemento = new Metodos.ProdutoGrupoComplemento(_configuracao);
                    // Groups saved earlier are deleted before new ones are created.
                    if (produtoDelivery.GruposComplementos?.Count > 0)
                        produtoGrupoComplemento.Deletar(produtoDelivery);

                    // Both Complementos and Pizzas must be non-null for Concat.
                    var complementosPizzas = produtoDelivery.Complementos.Concat(produtoDelivery.Pizzas).ToList();
                    // Folds Normal and PizzaSaborDoce into PizzaSabores, so each type gets one
                    // group. For example, options of type Normal, PizzaSaborDoce and PizzaSabores
                    // produce a single PizzaSabores group.
                    var listaTipoOpcionais = complementosPizzas
                        .Select(x => (x.TipoOpcional == TipoOpcional.PizzaSaborDoce || x.TipoOpcional == TipoOpcional.Normal) ? TipoOpcional.PizzaSabores : x.TipoOpcional)
                        .Distinct()
                        .ToList();

                    var codigoIntegracao = string.Empty;
                    foreach (var tipoOpcional in listaTipoOpcionais)
                    {
                        codigoIntegracao = produtoGrupoComplemento.Integrar(produtoDelivery, tipoOpcional);
                        if (!string.IsNullOrWhiteSpace(codigoIntegracao))
                        {
                            // Records the new group so the option loop below can find its code by
                            // type.
                            produtoDelivery.GruposComplementos.Add(
                                new ProdutoGrupoComplemento
                                {
                                    CodProdutoECommerceDelivery = produtoDelivery.CodProdutoECommerce.GetValueOrDefault(),
                                    CodigoIntegracao = codigoIntegracao,
                                    TipoOpcional = tipoOpcional,
                                });
                        }

                        if (string.IsNullOrWhiteSpace(produtoDelivery.MensagemErro))
                        {
                            produtoGrupoComplemento.VincularGrupoComplementoProdutoPai(produtoDelivery, tipoOpcional, codigoIntegracao, produtoDelivery.CodigoProdutoIntegracao);
                        }
                    }


                    // Codigo do grupo de complemento do produto pai
                    if (string.IsNullOrWhiteSpace(produtoDelivery.MensagemErro))
                    {

                        var produtoComplemento = new Metodos.ProdutoComplemento(_configuracao);
                        var codigoGrupoComplemento = string.Empty;
                        foreach (var item in complementosPizzas)
                        {
                            TipoOpcional tipoOpcionalFiltro;
                            var itemProduto = new Produto();
                            tipoOpcionalFiltro = item.TipoOpcional;
                            if (tipoOpcionalFiltro == TipoOpcional.Normal || tipoOpcionalFiltro == TipoOpcional.PizzaSaborDoce)
                                tipoOpcionalFiltro = TipoOpcional.PizzaSabores;
                            // Applies the same folding as above, so an option of type Normal finds
                            // the PizzaSabores group code. The result is null when no group was
                            // recorded for that type.
                            codigoGrupoComplemento = produtoDelivery.GruposComplementos.Where(x => x.TipoOpcional == tipoOpcionalFiltro).Select(x => x.CodigoIntegracao).FirstOrDefault();

                            itemProduto.Descricao = item.Nome;
                            itemProduto.Observacoes = item.Descricao;
                            itemProduto.CodProduto = item.CodProdutoOpcional;
                            itemProduto.ValorUnitario = item.ValorUnitario;
                            itemProduto.Imagem.CaminhoImagem = item.Imagem.CaminhoImagem;

                            // Integra item de complemento
                            itemProduto = produto.Integrar(itemProduto);
                            if (!string.IsNullOrWhiteSpace(itemProduto.MensagemErro))
                                item.MensagemErro = itemProduto.MensagemErro;
                            else if (!string.IsNullOrWhiteSpace(itemProduto.CodigoProdutoIntegracao))
                            {
                                // Vincula item ao complemento
                                produtoComplemento.Integrar(item, codigoGrupoComplemento, itemProduto.CodigoProdutoIntegracao);
                            }

                            // Catches an error from either step, because
                            // produtoComplemento.Integrar also receives the item.
                            if (!string.IsNullOrWhiteSpace(item.MensagemErro))
                            {
                                // Appends rather than replaces. For example, an existing "A" and
                                // an item error "B" become "A", a newline, then "B". Later options
                                // are still processed after an error.
                                produtoDelivery.MensagemErro = string.IsNullOrWhiteSpace(produtoDelivery.MensagemErro) ? item.MensagemErro : produtoDelivery.MensagemErro + Environment.NewLine + item.MensagemErro;
                            }
                        }
                    }
                }
            }

            return produtoDelivery;
        }

        #endregion

        #region Pedido

        /// <summary>
        /// Thin delegations. A new helper is built from the shared configuration on every call.
        /// </summary>
        public List<Pedido> RetornaPedidos(PedidoFiltros filtros)
        {
            return new Metodos.Pedido(_configuracao).RetornaPedidos(filtros);
        }

        public void AlterarStatusPedido(Entidades.PedidoStatus pedidoStatus)
        {
            new Metodos.Pedido(_configuracao).AlterarStatusPedido(pedidoStatus);
        }

        #endregion

        #region Polling

        /// <summary>
        /// Fetches pending events. ConfirmarRecebimentoEventos takes the same entity list to
        /// acknowledge them.
        /// </summary>
        public List<Entidades.EventosPolling> RetornaEventosPolling()
        {
            return new Metodos.EventosPolling(_configuracao)
                .ConsultarEventos();
        }

        public void ConfirmarRecebimentoEventos(List<Entidades.EventosPolling> eventosPolling)
        {
            new Metodos.EventosPolling(_configuracao)
                .ConfirmarEventos(eventosPolling);
        }

        #endregion

        #region OAuth

        private OAuthResponse PostOAuth()
        {
            // Sends a key=value form body rather than JSON. asMediaType below declares it as
            // form-urlencoded.
            var body = "clientId=" + _configuracao.ClientIDiFood +
                "&clientSecret=" + _configuracao.ClientSecretiFood +
                "&grantType=client_credentials";
            var result = new Comunicacao(
                _configuracao.WebService,
                "/authentication/v1.0/oauth/token",
                "")
            .asMediaType("application/x-www-form-urlencoded")
            .PostJsonAsync(body, null);

            return JsonHelper.DeserializeObject<OAuthResponse>(result);
        }
        #endregion

        #region Catalogo

        /// <summary>
        /// The merchant ID goes into the path, and the token from GeraTokenAcesso is sent as a
        /// bearer header. The reply is an array, so it is deserialized as a list.
        /// </summary>
        private List<CatalogResponse> GetCatalogs()
        {
            var result = new Comunicacao(
                _configuracao.WebService,
                "/catalog/v1.0/merchants/" + _configuracao.MerchantIDiFood + "/catalogs",
                "")
            .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
            .GetAsync();

            return JsonHelper.DeserializeObjectList<CatalogResponse>(result);
        }
        #endregion

        #region Merchant
        /// <summary>
        /// Returns the status array for the configured merchant. ConsultarStatusLoja reads its
        /// first entry.
        /// </summary>
        private List<MerchantStatus> GetMerchantStatus()
        {
            var result = new Comunicacao(
                _configuracao.WebService,
                "/merchant/v1.0/merchants/" + _configuracao.MerchantIDiFood + "/status",
                "")
            .asAuthenticationHeaderBaerer(_configuracao.TokenAcessoiFood)
            .GetAsync();

            return JsonHelper.DeserializeObjectList<MerchantStatus>(result);
        }
        #endregion
    }

}
