/*
 * Wraps the Mercado Livre REST API for the integration layer: ad status changes, product and
 * catalog publishing, category lookups, listing integrated products and reading orders. Every
 * request goes through a shared bearer header held in `_parameterHeader`, so the constructor must
 * finish its token check before any other call. Query methods first build a parameter dictionary,
 * then call one of the private `Get*`/`Post*`/`Put*` helpers, deserialize the JSON and map it onto
 * the integration entities. Failures in the public methods go to `MercadoLivreHelper.TratarErro`;
 * if that returns, the method returns whatever result object was built up to that point.
 */
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.MercadoLivre.Metodos;
using Jalritor.Integracoes.ECommerces.MercadoLivre.Model;
using static Jalritor.Integracoes.ECommerces.MercadoLivre.Model.CategoryAttributes;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.API.Exceptions;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using static Evvavex.Serialization.Json.JsonHelper;
using static Evvavex.Util.ConversorHelper;
using Exception = System.Exception;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre
{
    /// <summary>
    /// One instance is bound to one e-commerce configuration and keeps using it and its
    /// authorization header for every later call.
    /// </summary>
    internal class MercadoLivre
    {
        #region Propriedades
        /// <summary>
        /// The same configuration object the caller passed in; the constructor writes `WebService`
        /// onto it, so the caller sees that change too.
        /// </summary>
        private ECommerceConfiguracao _eCommerceConfiguracao;
        /// <summary>
        /// One header instance shared by every request here and by the `Metodos.*` helpers built
        /// later, so updating its `Value` after a token refresh affects all later calls.
        /// </summary>
        private ParameterHeader _parameterHeader = new ParameterHeader();
        #endregion

        #region Construtor
        public MercadoLivre(ECommerceConfiguracao eCommerceConfiguracao)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;
            // Overwrites any base address in the configuration; every helper below except
            // `GetPaymentMethods` builds its URL from this value.
            _eCommerceConfiguracao.WebService = "https://api.mercadolibre.com/";
            _parameterHeader.Name = "authorization";
            _parameterHeader.Value = "Bearer " + eCommerceConfiguracao.AccessTokenMercadoLivre;
            // `ServicePointManager.SecurityProtocol` is process-wide, so this forces TLS 1.2 for
            // every `ServicePointManager`-based connection in the process, not only for this
            // class.
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            // Posting a test user serves as a token probe: `GeraUsuarioTeste` turns a
            // `RequestException` into `TokenException`, and only that exception triggers the token
            // generation or refresh below.
            try
            {
                GeraUsuarioTeste();
            }
            catch (TokenException)
            {
                // `GeraTokenAcesso` returns the same configuration instance, so the header is
                // rebuilt from whatever token `Acesso` left on it.
                _eCommerceConfiguracao = GeraTokenAcesso();
                _parameterHeader.Value = "Bearer " + _eCommerceConfiguracao.AccessTokenMercadoLivre;
            }
        }
        #endregion

        #region Métodos
        /// <summary>
        /// Serializes the new status into a small JSON body and sends it with PUT to the ad's
        /// `items/{id}` resource; the response body is not read.
        /// </summary>
        public void AlterarStatusAnuncio(string codigoProdutoIntegracao, string status)
        {
            try
            {
                string json = MontaJsonAlterarStatusAnuncio(status);

                PutItems(codigoProdutoIntegracao, json);
            }
            catch (WebException ex)
            {
                MercadoLivreHelper.TratarErro(ex);
            }
            catch (RegraDeNegocioException ex)
            {
                MercadoLivreHelper.TratarErro(ex.Message);
            }
            catch (System.Exception ex)
            {
                MercadoLivreHelper.TratarErro(ex.Message);
            }
        }

        /// <summary>
        /// Responsável por gerar o Access Token para a comunicação com o MercadoLivre
        /// </summary>
        public ECommerceConfiguracao GeraTokenAcesso()
        {
            // `Acesso` receives the shared configuration object, so its results are read back from
            // `_eCommerceConfiguracao` itself.
            var acesso = new Acesso(_eCommerceConfiguracao);

            // A full token generation runs only when both the access token and the refresh token
            // are empty; if either one is present, the existing tokens are refreshed instead.
            if (string.IsNullOrEmpty(_eCommerceConfiguracao.AccessTokenMercadoLivre) && string.IsNullOrEmpty(_eCommerceConfiguracao.RefreshTokenMercadoLivre))
                acesso.Gerar();
            else
                acesso.Atualizar();

            // Returns the field itself rather than a copy; the constructor relies on this when it
            // reassigns the field and rebuilds the header.
            return _eCommerceConfiguracao;
        }

        /// <summary>
        /// Responsável por gerar um USUARIO/SENHA para testes do MercadoLivre
        /// </summary>
        public UsuarioTeste GeraUsuarioTeste()
        {
            // Starts empty; the nickname and password are filled only when the POST succeeds.
            var usuarioTeste = new UsuarioTeste();
            try
            {
                string json = MontaJsonGerarUsuarioTeste();

                TestUserResponse testUserResponse = PostTestUser(json);

                usuarioTeste.Usuario = testUserResponse.nickname;
                usuarioTeste.Senha = testUserResponse.password;
            }
            catch (WebException ex)
            {
                MercadoLivreHelper.TratarErro(ex);
            }
            catch (RegraDeNegocioException ex)
            {
                MercadoLivreHelper.TratarErro(ex.Message);
            }
            catch (RequestException ex)
            {
                // Re-thrown on purpose instead of handed to `TratarErro`, because the constructor
                // catches `TokenException` to decide that a new token is needed.
                throw new TokenException(ex.Message);
            }
            catch (System.Exception ex)
            {
                MercadoLivreHelper.TratarErro(ex.Message);
            }

            // If a non-request error was handled by `TratarErro` and that call returned, the
            // caller gets a `UsuarioTeste` with no user or password.
            return usuarioTeste;
        }

        public Entidades.Produto IntegrarProduto(Entidades.Produto produto)
        {
            // A null flag counts as false, so ordinary product integration runs unless
            // catalog-only integration is explicitly set to true.
            if (!produto.IntegrarApenasCatalogos.GetValueOrDefault())
            {
                // The product returned by the product integration replaces the input, so catalog
                // integration below sees any data it filled in.
                produto = new Metodos.Produto(_eCommerceConfiguracao, _parameterHeader).Integrar(produto);
            }

            // Catalog integration always runs, in both the catalog-only case and the full case.
            new Metodos.Catalogo(_eCommerceConfiguracao, _parameterHeader).Integrar(produto);

            return produto;
        }

        public List<Entidades.Categoria> RetornaCategorias(string categoria)
        {
            // Each call creates a new `Metodos.Categoria` over the shared configuration and
            // header, so no category state is kept between calls.
            var categorias = new Metodos.Categoria(_eCommerceConfiguracao, _parameterHeader).RetornaCategorias(categoria);

            return categorias;
        }
        public List<CategoriaAtributosRetorno> RetornaCategoriasAtributos(string categoria)
        {
            var categorias = new Metodos.Categoria(_eCommerceConfiguracao, _parameterHeader).RetornaCategoriasAtributos(categoria);

            return categorias;
        }
        public string RetornaCategoriaCaminhoRaiz(string categoria)
        {
            return new Metodos.Categoria(_eCommerceConfiguracao, _parameterHeader).RetornaCategoriaCaminhoRaiz(categoria);
        }

        /// <summary>
        /// Responsável por retornar a lista de produtos integrados no MercadoLivre
        /// </summary>
        /// <param name="produtoIntegradoFiltros">Entidade de filtros de pesquisa</param>
        public ProdutoIntegradoRetorno RetornaProdutos(ProdutoIntegradoFiltros produtoIntegradoFiltros)
        {
            // Pagination fields stay unset unless the lookup reaches the assignments at the end of
            // the `try` block.
            var produtoIntegradoRetorno = new ProdutoIntegradoRetorno();
            Dictionary<string, object> dicionario;
            var produtoTotal = 0;
            try
            {
                var productsResponse = new ProductsResponse();

                // Two modes: an explicit list of ad ids is fetched directly, or, when the list is
                // null, the seller's items are searched with paging. An empty but non-null list
                // returns at once with no products, total or page info.
                if (produtoIntegradoFiltros.IDsAssociados != null)
                {
                    if (produtoIntegradoFiltros.IDsAssociados.Count > 0)
                    {
                        dicionario = MontaDicionarioConsultarDadosProdutos(produtoIntegradoFiltros.IDsAssociados);
                        PopulaProdutos(produtoIntegradoRetorno, dicionario, produtoIntegradoFiltros.TipoConsultaMercadoLivre);
                        // In id mode the total is the count left after the Produtos/Catalogos
                        // filter in `PopulaProdutos`.
                        produtoTotal = produtoIntegradoRetorno.ListaProdutosIntegrados.Count();
                    }
                    else
                        return produtoIntegradoRetorno;
                }
                else
                {
                    // Search mode needs the seller id, so `GetUser` adds a request to `users/me`
                    // before the item search.
                    dicionario = MontaDicionarioConsultarProdutos(produtoIntegradoFiltros);

                    var userResponse = GetUser();

                    // The search returns only ad ids plus paging data; titles, prices and
                    // variations come from the second, multi-id request below.
                    productsResponse = GetUserItems(userResponse.id, dicionario);

                    if (productsResponse.results.Count > 0)
                    {
                        dicionario.Clear();

                        dicionario = MontaDicionarioConsultarDadosProdutos(productsResponse.results);

                        PopulaProdutos(produtoIntegradoRetorno, dicionario, produtoIntegradoFiltros.TipoConsultaMercadoLivre);

                        // In search mode the total comes from the server's paging total, which
                        // counts the search results before the Produtos/Catalogos filter is
                        // applied.
                        produtoTotal = productsResponse.paging.total;
                    }
                }

                // These assignments are skipped when an exception is thrown above, so an error
                // result carries neither totals nor page numbers.
                produtoIntegradoRetorno.TotalProdutos = produtoTotal;
                produtoIntegradoRetorno.Pagina = produtoIntegradoFiltros.PaginaCorrente;
                produtoIntegradoRetorno.RegistrosPorPagina = produtoIntegradoFiltros.RegistrosPorPagina;
            }
            catch (WebException ex)
            {
                MercadoLivreHelper.TratarErro(ex);
            }
            catch (RegraDeNegocioException ex)
            {
                MercadoLivreHelper.TratarErro(ex.Message);
            }
            catch (System.Exception ex)
            {
                MercadoLivreHelper.TratarErro(ex.Message);
            }

            return produtoIntegradoRetorno;
        }

        /// <summary>
        /// Fetches full item data for the ids in `dicionario` and maps each item, with its
        /// variations, onto `ProdutoIntegrado` in the result object.
        /// </summary>
        private void PopulaProdutos(ProdutoIntegradoRetorno produtoIntegradoRetorno, Dictionary<string, object> dicionario, TipoConsultaMercadoLivre tipoConsulta)
        {
            List<ProductsDataResponse> productsDataResponse = GetItems(dicionario);

            // The projection is lazy; it runs once, when `ToList` is called below after the
            // optional filter is applied. A variation description joins its attributes as "name:
            // value" with ", ", so two attributes A=1 and B=2 give "A: 1, B: 2". The variation SKU
            // is always left empty.
            IEnumerable<ProdutoIntegrado> produtosIntegrados = productsDataResponse.Select(pld => new ProdutoIntegrado
            {
                SKU = pld.body.seller_custom_field,
                Produto = pld.body.title,
                CodigoProdutoIntegracao = pld.body.id,
                CodigoCategoriasIntegracao = pld.body.category_id,
                TipoAnuncioIntegracao = pld.body.listing_type_id,
                StatusAnuncioIntegracao = pld.body.status,

                Descricao = pld.body.title,
                Preco = pld.body.price,
                ListaVariantes = pld.body.variations.Select(pldV => new ProdutoVarianteIntegrado
                {
                    SKU = "",
                    CodigoVarianteIntegracao = pldV.id,
                    Descricao = string.Join(", ", pldV.attribute_combinations.Select(x => x.name + ": " + x.value_name)),

                }).ToList(),
                Catalogo = pld.body.catalog_listing
            });

            // Produtos keeps only non-catalog ads and Catalogos keeps only catalog ads; any other
            // query type keeps both.
            if (tipoConsulta == TipoConsultaMercadoLivre.Produtos)
                produtosIntegrados = produtosIntegrados.Where(x => !x.Catalogo);
            else if (tipoConsulta == TipoConsultaMercadoLivre.Catalogos)
                produtosIntegrados = produtosIntegrados.Where(x => x.Catalogo);

            // Replaces the whole list on the result object rather than appending to it.
            produtoIntegradoRetorno.ListaProdutosIntegrados = produtosIntegrados.ToList();
        }

        /// <summary>
        /// Responsável por Obter os dados de um produto integrado pelo MercadoLivre
        /// </summary>
        /// <param name="codigoProdutoIntegracao">O produtoId retornado na integração do produto</param>
        public ProdutoIntegradoRetorno RetornaProduto(string codigoProdutoIntegracao)
        {
            // Errors leave this result with an empty product list, unless the exception came after
            // the `Add` call.
            var produtoIntegradoRetorno = new ProdutoIntegradoRetorno();
            try
            {
                // Reuses the multi-get endpoint with a single id, so the response is still a list.
                Dictionary<string, object> dicionario = MontaDicionarioConsultarDadosProdutos(new List<string> { codigoProdutoIntegracao });

                // If no item comes back, `FirstOrDefault` yields null and the member accesses
                // below throw, so control goes to the general catch.
                ProductsDataResponse productsDataResponse = GetItems(dicionario).FirstOrDefault();

                // The item's attributes are serialized to a JSON string and stored on the product,
                // so callers receive the category attributes as text.
                var jsonAtributosCategoria = MontaJsonAtributosCategoria(productsDataResponse);

                // Unlike the list mapping, this also fills `Valores`: the attribute values joined
                // with "#" and upper-cased, so values "azul" and "m" become "AZUL#M".
                produtoIntegradoRetorno.ListaProdutosIntegrados.Add(new ProdutoIntegrado
                {
                    Descricao = productsDataResponse.body.title,
                    Preco = productsDataResponse.body.price,
                    SKU = productsDataResponse.body.seller_custom_field,
                    Produto = productsDataResponse.body.title,
                    CodigoProdutoIntegracao = productsDataResponse.body.id,
                    CodigoCategoriasIntegracao = productsDataResponse.body.category_id,
                    TipoAnuncioIntegracao = productsDataResponse.body.listing_type_id,
                    StatusAnuncioIntegracao = productsDataResponse.body.status,
                    JsonAtributosCategoria = jsonAtributosCategoria,
                    ListaVariantes = productsDataResponse.body.variations.Select(pldV => new ProdutoVarianteIntegrado
                    {
                        SKU = "",
                        CodigoVarianteIntegracao = pldV.id,
                        Descricao = string.Join(", ", pldV.attribute_combinations.Select(x => x.name + ": " + x.value_name)),
                        Valores = string.Join("#", pldV.attribute_combinations.Select(x => x.value_name)).ToUpper()

                    }).ToList()
                });
            }
            catch (WebException ex)
            {
                MercadoLivreHelper.TratarErro(ex);
            }
            catch (RegraDeNegocioException ex)
            {
                MercadoLivreHelper.TratarErro(ex.Message);
            }
            catch (System.Exception ex)
            {
                MercadoLivreHelper.TratarErro(ex.Message);
            }

            return produtoIntegradoRetorno;
        }

        /// <summary>
        /// Responsável por retornar a lista de pedidos recebidos pelo MercadoLivre
        /// </summary>
        /// <param name="pedidoFiltros">Entidade de filtros de pesquisa</param>
        public PedidoRetorno RetornaPedidos(PedidoFiltros pedidoFiltros)
        {
            // On error, this is returned empty or partly filled, depending on where the failure
            // happened.
            var pedidoRetorno = new PedidoRetorno();
            try
            {
                // Building the filters already makes a request, to `users/me`, to obtain the
                // seller id.
                Dictionary<string, object> dicionario = MontaDicionarioConsultarPedidos(pedidoFiltros);

                OrdersResponse ordersResponse = GetOrders(dicionario);

                // Each order costs at least one extra request for its billing info, and another to
                // the payments API when billing info is missing, so the number of calls grows with
                // the page size.
                if (ordersResponse.results.Count() > 0)
                {
                    foreach (Result pedidoML in ordersResponse.results)
                    {
                        // The buyer nickname from the search is replaced here by a display name
                        // taken from billing data, and the mapping below reads it back from
                        // `buyer.nickname`.
                        OrderBillingInfoResponse orderBillingInfoResponse = GetOrderBillingInfo(pedidoML.id);

                        if (orderBillingInfoResponse == null)
                        {
                            // Falls back to the first payment only and asks the Mercado Pago
                            // payments endpoint for it, using the same bearer header.
                            PaymentMethods paymentMethods = GetPaymentMethods(pedidoML.payments[0].id);

                            // Thrown inside the loop, so one order without payment data stops the
                            // whole page; the general catch passes its message to `TratarErro`.
                            if (paymentMethods == null)
                                throw new RegraDeNegocioException($"Pedido [{pedidoML.id}] sem informações de pagamento");

                            // The payer's first and last name win; otherwise the cardholder name
                            // is used, and if that is null as well the original nickname stays.
                            if (!string.IsNullOrWhiteSpace(paymentMethods.payer?.first_name))
                                pedidoML.buyer.nickname = paymentMethods.payer?.first_name + " " + paymentMethods.payer?.last_name;
                            else
                                pedidoML.buyer.nickname = (paymentMethods.card?.cardholder?.name ?? pedidoML.buyer.nickname);


                        }
                        else
                        {
                            // For a CPF the name is built from the FIRST_NAME and LAST_NAME
                            // entries; a missing entry becomes null, so only a first name yields
                            // that name followed by a trailing space. Any other document type uses
                            // BUSINESS_NAME.
                            if (orderBillingInfoResponse.billing_info.doc_type.Equals("CPF", StringComparison.OrdinalIgnoreCase))
                                pedidoML.buyer.nickname = (orderBillingInfoResponse.billing_info.additional_info.Where(x => x.type.Equals("FIRST_NAME", StringComparison.OrdinalIgnoreCase)).Select(x => x.value).FirstOrDefault())
                                        + " " + (orderBillingInfoResponse.billing_info.additional_info.Where(x => x.type.Equals("LAST_NAME", StringComparison.OrdinalIgnoreCase)).Select(x => x.value).FirstOrDefault());
                            else
                                pedidoML.buyer.nickname = (orderBillingInfoResponse.billing_info.additional_info.Where(x => x.type.Equals("BUSINESS_NAME", StringComparison.OrdinalIgnoreCase)).Select(x => x.value).FirstOrDefault());
                        }
                    }
                }

                // Telephone is always empty, and the creation date is kept as text rather than as
                // a date.
                pedidoRetorno.ListaPedidos = ordersResponse.results.Select(ped => new Pedido
                {
                    Id = ped.id.ToString(),
                    Numero = ped.id.ToString(),
                    CompradorNome = ped.buyer.nickname,
                    CompradorTelefone = "",
                    DataCriacaoString = ped.date_created.ToString(),
                    Status = ped.status,
                    ValorTotal = ped.paid_amount
                }).ToList();

                // Total and paging come from the search response, not from the length of the
                // mapped list.
                pedidoRetorno.TotalPedidos = ordersResponse.paging.total;

                pedidoRetorno.Pagina = pedidoFiltros.PaginaCorrente;
                pedidoRetorno.RegistrosPorPagina = pedidoFiltros.RegistrosPorPagina;
            }
            catch (WebException ex)
            {
                MercadoLivreHelper.TratarErro(ex);
            }
            catch (System.Exception ex)
            {
                MercadoLivreHelper.TratarErro(ex.Message);
            }

            return pedidoRetorno;
        }

        /// <summary>
        /// Responsável por Obter os dados de um pedido recebido pelo MercadoLivre
        /// </summary>
        /// <param name="pedidoFiltros">Entidade de filtros de pesquisa</param>
        public Pedido RetornaPedido(PedidoFiltros pedidoFiltros)
        {
            // Replaced at the end of the `try` block by a fully built `Pedido`; a failure before
            // that leaves this empty instance as the return value.
            var pedidoRetorno = new Pedido();
            try
            {
                ShippingResponse shippingResponse = null;
                Endereco endereco = null;
                string cpf = string.Empty;
                string cnpj = string.Empty;
                string nomeComprador = string.Empty;
                string documentType = string.Empty;
                // Starts as a natural person and changes to a legal entity only when a CNPJ is
                // found.
                var tipoPessoa = TipoPessoa.PessoaFisica;

                // The order id from the filters is placed directly into the `orders/{id}` path.
                OrderResponse orderResponse = GetOrder(pedidoFiltros.CodigoPedido);

                // Billing info is the preferred source for the buyer document and name; the
                // payment record is consulted only when this returns null.
                OrderBillingInfoResponse orderBillingInfoResponse = GetOrderBillingInfo(orderResponse.id);
                if (orderBillingInfoResponse == null)
                {
                    PaymentMethods paymentMethods = GetPaymentMethods(orderResponse.payments[0].id);

                    if (paymentMethods == null)
                        throw new RegraDeNegocioException($"Pedido [{orderResponse.id}] sem informações de pagamento");

                    // When the payer has no identification type, name and document both stay empty
                    // in this branch.
                    documentType = paymentMethods.payer?.identification?.type;

                    if (!string.IsNullOrWhiteSpace(documentType))
                    {
                        if (!string.IsNullOrWhiteSpace(paymentMethods.payer?.first_name))
                            nomeComprador = paymentMethods.payer?.first_name + " " + paymentMethods.payer?.last_name;
                        else
                            nomeComprador = paymentMethods.card?.cardholder.name;

                        // Compared with plain equality, so only the exact upper-case "CPF" or
                        // "CNPJ" is recognized in this branch; the billing-info branch ignores
                        // case.
                        if (paymentMethods.payer.identification.type == "CPF")
                        {
                            cpf = paymentMethods.payer.identification.number;
                        }
                        else if (paymentMethods.payer.identification.type == "CNPJ")
                        {
                            cnpj = paymentMethods.payer.identification.number;
                            tipoPessoa = TipoPessoa.PessoaJuridica;
                        }
                    }
                }
                else
                {
                    // Document types other than CPF and CNPJ leave the name and both documents
                    // empty.
                    documentType = orderBillingInfoResponse.billing_info.doc_type;

                    if (!string.IsNullOrWhiteSpace(documentType))
                    {
                        if (documentType.Equals("CPF", StringComparison.OrdinalIgnoreCase))
                        {
                            cpf = orderBillingInfoResponse.billing_info.doc_number;
                            nomeComprador = (orderBillingInfoResponse.billing_info.additional_info.Where(x => x.type.Equals("FIRST_NAME", StringComparison.OrdinalIgnoreCase)).Select(x => x.value).FirstOrDefault())
                                            + " " + (orderBillingInfoResponse.billing_info.additional_info.Where(x => x.type.Equals("LAST_NAME", StringComparison.OrdinalIgnoreCase)).Select(x => x.value).FirstOrDefault());

                        }
                        else if (documentType.Equals("CNPJ", StringComparison.OrdinalIgnoreCase))
                        {
                            cnpj = orderBillingInfoResponse.billing_info.doc_number;
                            tipoPessoa = TipoPessoa.PessoaJuridica;

                            nomeComprador = (orderBillingInfoResponse.billing_info.additional_info.Where(x => x.type.Equals("BUSINESS_NAME", StringComparison.OrdinalIgnoreCase)).Select(x => x.value).FirstOrDefault());
                        }
                    }
                }

                // A null shipping id maps to 0, which skips the shipment request.
                var shipmentId = orderResponse.shipping.id.HasValue ? ConversorHelper.Long(orderResponse.shipping.id) : 0;

                if (shipmentId > 0)
                    shippingResponse = GetShipping(shipmentId);

                // Address priority: the shipment's receiver address, then the address entries in
                // billing info, then none. When neither source exists, the order is accepted only
                // if a CPF was found.
                if (shippingResponse != null)
                {
                    endereco = new Endereco
                    {
                        Id = 0,
                        Logradouro = shippingResponse.receiver_address.street_name,
                        Numero = shippingResponse.receiver_address.street_number,
                        Complemento = string.IsNullOrWhiteSpace(shippingResponse.receiver_address.comment) ? string.Empty : shippingResponse.receiver_address.comment,
                        Bairro = shippingResponse.receiver_address.neighborhood.name,
                        Cidade = shippingResponse.receiver_address.city.name,
                        CEP = shippingResponse.receiver_address.zip_code,
                        Telefone = "",
                        Estado = shippingResponse.receiver_address.state.name
                    };
                }
                else if (orderBillingInfoResponse != null)
                {
                    // Each field is looked up by its entry type; a missing entry gives a null
                    // field instead of an error.
                    endereco = new Endereco
                    {
                        Id = 0,
                        Logradouro = orderBillingInfoResponse.billing_info.additional_info.Where(x => x.type.Equals("STREET_NAME", StringComparison.OrdinalIgnoreCase)).Select(x => x.value).FirstOrDefault(),
                        Numero = orderBillingInfoResponse.billing_info.additional_info.Where(x => x.type.Equals("STREET_NUMBER", StringComparison.OrdinalIgnoreCase)).Select(x => x.value).FirstOrDefault(),
                        Complemento = orderBillingInfoResponse.billing_info.additional_info.Where(x => x.type.Equals("COMMENT", StringComparison.OrdinalIgnoreCase)).Select(x => x.value).FirstOrDefault(),
                        Bairro = orderBillingInfoResponse.billing_info.additional_info.Where(x => x.type.Equals("NEIGHBORHOOD", StringComparison.OrdinalIgnoreCase)).Select(x => x.value).FirstOrDefault(),
                        Cidade = orderBillingInfoResponse.billing_info.additional_info.Where(x => x.type.Equals("CITY_NAME", StringComparison.OrdinalIgnoreCase)).Select(x => x.value).FirstOrDefault(),
                        CEP = orderBillingInfoResponse.billing_info.additional_info.Where(x => x.type.Equals("ZIP_CODE", StringComparison.OrdinalIgnoreCase)).Select(x => x.value).FirstOrDefault(),
                        Telefone = "",
                        Estado = orderBillingInfoResponse.billing_info.additional_info.Where(x => x.type.Equals("STATE_NAME", StringComparison.OrdinalIgnoreCase)).Select(x => x.value).FirstOrDefault()
                    };
                }
                else
                {
                    // Reached only when both shipping and billing info are missing, so the CPF can
                    // only have come from the payment record; a CNPJ-only buyer is rejected here.
                    if (string.IsNullOrWhiteSpace(cpf))
                    {
                        throw new RegraDeNegocioException("O Mercado Livre não retornou os dados cadastrais do cliente do pedido necessários para cadastrar do mesmo.");
                    }
                }

                var comprador = new Comprador
                {
                    Nome = nomeComprador,
                    TipoPessoa = tipoPessoa,
                    CPF = cpf,
                    CNPJ = cnpj,
                    Email = string.Empty
                };

                // Without an address the buyer keeps whatever default `Comprador` gives
                // `EnderecoDefault`.
                if (endereco != null)
                    comprador.EnderecoDefault = endereco;

                // The integration code is the variation id when one exists and the ad id
                // otherwise, and `ProdutoVariante` marks which one was used. Quantity goes through
                // a string and is parsed with a point as decimal separator.
                List<PedidoItem> pedidoItens = orderResponse.order_items.Select(item => new PedidoItem
                {
                    Nome = item.item.title,
                    CodigoIntegracao = string.IsNullOrWhiteSpace(item.item.variation_id) ? item.item.id : item.item.variation_id,
                    Quantidade = ConversorHelper.Decimal_SeparadorPonto(item.quantity.ToString()),
                    Preco = item.unit_price,
                    ProdutoVariante = !string.IsNullOrEmpty(item.item?.variation_id)
                }).ToList();

                // Freight type depends on the shipping cost: a cost above zero means paid by the
                // recipient, zero means paid by the sender, and no shipment means not applicable.
                // A status containing "cancelled" marks the order as cancelled; every other status
                // counts as approved.
                pedidoRetorno = new Pedido
                {
                    Id = orderResponse.id.ToString(),
                    Numero = orderResponse.id.ToString(),
                    DataCriacao = orderResponse.date_created,
                    CompradorNome = nomeComprador,
                    CompradorTelefone = string.Empty,
                    ValorFrete = shippingResponse == null ? decimal.Zero : shippingResponse.shipping_option.cost,
                    TipoFrete = shippingResponse == null ? TipoFrete.NaoAplica : shippingResponse.shipping_option.cost > 0 ? TipoFrete.PorContaDoDestinatario : TipoFrete.PorContaDoRemetente,
                    ValorDescontos = orderResponse.coupon != null ? orderResponse.coupon.amount : decimal.Zero,
                    ValorTotal = orderResponse.paid_amount,
                    Status = orderResponse.status,
                    TipoStatus = TipoStatus.Aberto,
                    Situacao = orderResponse.status.Contains("cancelled") ? TipoSituacao.Cancelado : TipoSituacao.Aprovado,
                    Comprador = comprador,
                    ListaPedidoItens = pedidoItens,
                    EntregarPara = shippingResponse != null && shippingResponse.receiver_address != null && !string.IsNullOrWhiteSpace(shippingResponse.receiver_address.receiver_name) ? shippingResponse.receiver_address.receiver_name : string.Empty,
                    FormaDeEnvio = shippingResponse != null && !string.IsNullOrWhiteSpace(shippingResponse.tracking_method) ? shippingResponse.tracking_method : string.Empty,
                    FormaDePagamento = MercadoLivreHelper.RetornaFormaDePagamento(orderResponse.payments),
                    MeioDePagamento = string.Empty,
                    BandeiraCartao = MercadoLivreHelper.RetornaBandeiraCartao(orderResponse.payments),
                    Observacoes = string.IsNullOrWhiteSpace(orderResponse.comments) ? string.Empty : orderResponse.comments,
                    VerificarConfiguracaoTelefoneObrigatorio = false
                };
            }
            catch (WebException ex)
            {
                MercadoLivreHelper.TratarErro(ex);
            }
            catch (System.Exception ex)
            {
                MercadoLivreHelper.TratarErro(ex.Message);
            }

            // If an error was handed to `TratarErro` and it returned, this is the empty `Pedido`
            // created at the start.
            return pedidoRetorno;
        }
        #endregion

        #region Montar Json
        /// <summary>
        /// Produces a JSON object whose only field is the requested status string, passed through
        /// unchanged.
        /// </summary>
        private string MontaJsonAlterarStatusAnuncio(string status)
        {
            var statusRequest = new StatusRequest
            {
                status = status
            };
            return statusRequest.SerializeObject();
        }

        /// <summary>
        /// The site id is fixed, so test users are always requested for that one site.
        /// </summary>
        private string MontaJsonGerarUsuarioTeste()
        {
            var testUserRequest = new TestUserRequest
            {
                site_id = "MLB"
            };
            return testUserRequest.SerializeObject();
        }

        /// <summary>
        /// Converts each attribute of the item into a `CategoriaAtributos`, carrying the numeric
        /// value and unit only when the attribute has a structured value, and returns the list as
        /// JSON.
        /// </summary>
        private string MontaJsonAtributosCategoria(ProductsDataResponse productsDataResponse)
        {
            var categoriaAtributos = new List<CategoriaAtributos>();

            foreach (Jalritor.Integracoes.ECommerces.MercadoLivre.Model.CategoryAttributes.Attribute item in productsDataResponse.body.attributes)
            {
                categoriaAtributos.Add(new CategoriaAtributos
                {
                    Cod = item.id,
                    Descricao = item.name,
                    ValorID = item.value_id,
                    ValorNome = item.value_name,
                    ValorUnidade = item.value_struct == null ? null : new ValorUnidade
                    {
                        Valor = item.value_struct.number,
                        Unidade = item.value_struct.unit,
                    }
                });
            }

            // An item with no attributes serializes to an empty JSON array, provided `attributes`
            // is not null.
            return categoriaAtributos.SerializeObject();
        }
        #endregion

        #region Montar dicionarios
        /// <summary>
        /// Builds the query for the seller item search: page size, offset and optional SKU and
        /// free-text filters.
        /// </summary>
        private Dictionary<string, object> MontaDicionarioConsultarProdutos(ProdutoIntegradoFiltros produtoIntegradoFiltros)
        {
            var dicionario = new Dictionary<string, object>();
            dicionario.Add("limit", produtoIntegradoFiltros.RegistrosPorPagina);
            // The offset treats pages as zero-based: page 0 with 50 per page gives offset 0, page
            // 2 gives offset 100.
            dicionario.Add("offset", (produtoIntegradoFiltros.PaginaCorrente * produtoIntegradoFiltros.RegistrosPorPagina));
            if (!string.IsNullOrWhiteSpace(produtoIntegradoFiltros.SKU))
                dicionario.Add("sku", produtoIntegradoFiltros.SKU);
            if (!string.IsNullOrWhiteSpace(produtoIntegradoFiltros.Nome))
                dicionario.Add("q", produtoIntegradoFiltros.Nome);

            return dicionario;
        }

        /// <summary>
        /// Joins the ids with commas into one `ids` parameter, so "A1" and "B2" become "A1,B2" and
        /// are fetched in a single request.
        /// </summary>
        internal Dictionary<string, object> MontaDicionarioConsultarDadosProdutos(List<string> produtoIds)
        {
            var dicionario = new Dictionary<string, object>();

            dicionario.Add("ids", string.Join(",", produtoIds));

            return dicionario;
        }

        /// <summary>
        /// Builds the order search query scoped to the current seller, with optional date range and
        /// status plus page size and zero-based offset.
        /// </summary>
        private Dictionary<string, object> MontaDicionarioConsultarPedidos(PedidoFiltros pedidoFiltros)
        {
            var dicionario = new Dictionary<string, object>();

            // Makes a network request as part of building the dictionary, so this method can fail
            // with the same errors as the API calls.
            UserResponse userResponse = GetUser();

            dicionario.Add("seller", userResponse.id);
            // The start date is reduced to its day and sent from midnight, and the end date runs
            // to 23:59:59 on its day, both with a zero UTC offset, so the range covers whole days.
            if (pedidoFiltros.DataInicial.HasValue)
                dicionario.Add("order.date_created.from", $"{ConversorHelper.Date(pedidoFiltros.DataInicial.ToString()).ToString("yyyy-MM-dd")}{"T00:00:00.000-00:00"}");
            if (pedidoFiltros.DataFinal.HasValue)
                dicionario.Add("order.date_created.to", $"{ConversorHelper.Date(pedidoFiltros.DataFinal.ToString()).ToString("yyyy-MM-dd")}{"T23:59:59.000-00:00"}");
            if (!string.IsNullOrEmpty(pedidoFiltros.Status))
                dicionario.Add("order.status", pedidoFiltros.Status);
            // Paging follows the same zero-based rule as the product search: offset is page times
            // page size.
            dicionario.Add("limit", pedidoFiltros.RegistrosPorPagina);
            dicionario.Add("offset", (pedidoFiltros.PaginaCorrente * pedidoFiltros.RegistrosPorPagina));

            return dicionario;
        }
        #endregion

        #region Métodos ML
        /// <summary>
        /// Reads the account behind the current token; its id is used as the seller id for item and
        /// order searches.
        /// </summary>
        private UserResponse GetUser()
        {
            var resposta_request = new Comunicacao(_eCommerceConfiguracao.WebService, $"users/me", "")
                        .asParameterHeader(_parameterHeader)
                        .GetAsync();

            return DeserializeObject<UserResponse>(resposta_request);
        }

        private ProductsResponse GetUserItems(string usuarioId, Dictionary<string, object> dicionario)
        {
            var resposta_request = new Comunicacao(_eCommerceConfiguracao.WebService, $"users/" + usuarioId + "/items/search", "")
                        .asParameterHeader(_parameterHeader)
                        .GetAsync(dicionario);

            return DeserializeObject<ProductsResponse>(resposta_request);
        }

        /// <summary>
        /// Multi-get over `items`; the response is a JSON array whose entries carry the item in
        /// `body`, hence the list deserialization.
        /// </summary>
        internal List<ProductsDataResponse> GetItems(Dictionary<string, object> dicionario)
        {
            var resposta_request = new Comunicacao(_eCommerceConfiguracao.WebService, $"items", "")
                        .asParameterHeader(_parameterHeader)
                        .GetAsync(dicionario);

            return DeserializeObjectList<ProductsDataResponse>(resposta_request);
        }

        private OrdersResponse GetOrders(Dictionary<string, object> dicionario)
        {
            var resposta_request = new Comunicacao(_eCommerceConfiguracao.WebService, $"orders/search", "")
                        .asParameterHeader(_parameterHeader)
                        .GetAsync(dicionario);

            return DeserializeObject<OrdersResponse>(resposta_request);
        }

        private OrderResponse GetOrder(string orderId)
        {
            var resposta_request = new Comunicacao(_eCommerceConfiguracao.WebService, $"orders/{orderId}", "")
                .asParameterHeader(_parameterHeader)
                .GetAsync();

            return DeserializeObject<OrderResponse>(resposta_request);
        }

        private OrderBillingInfoResponse GetOrderBillingInfo(long orderID)
        {
            var resposta_request = new Comunicacao(_eCommerceConfiguracao.WebService, $"orders/{orderID}/billing_info", "")
                .asParameterHeader(_parameterHeader)
                .GetAsync();

            return DeserializeObject<OrderBillingInfoResponse>(resposta_request);
        }

        /// <summary>
        /// The only call that leaves the Mercado Livre base address: it goes to the Mercado Pago
        /// payments API but sends the same Mercado Livre bearer header.
        /// </summary>
        private PaymentMethods GetPaymentMethods(string paymentID)
        {
            var resposta_request = new Comunicacao("https://api.mercadopago.com/", $"v1/payments/{paymentID}", "")
                .asParameterHeader(_parameterHeader)
                .GetAsync();

            return DeserializeObject<PaymentMethods>(resposta_request);
        }

        private ShippingResponse GetShipping(long shipmentId)
        {
            var resposta_request = new Comunicacao(_eCommerceConfiguracao.WebService, $"shipments/{shipmentId}", "")
                .asParameterHeader(_parameterHeader)
                .GetAsync();

            return DeserializeObject<ShippingResponse>(resposta_request);
        }

        /// <summary>
        /// Sends the prepared JSON with POST; the constructor relies on request failures here
        /// surfacing as `RequestException`.
        /// </summary>
        private TestUserResponse PostTestUser(String json)
        {
            var resposta_request = new Comunicacao(_eCommerceConfiguracao.WebService, $"users/test_user", "")
                    .asParameterHeader(_parameterHeader)
                    .PostJsonAsync(json);

            return DeserializeObject<TestUserResponse>(resposta_request);
        }

        /// <summary>
        /// Sends the JSON body with PUT to the item resource and ignores the response content.
        /// </summary>
        private void PutItems(string codigoProdutoIntegracao, String json)
        {
            var resposta_request = new Comunicacao(_eCommerceConfiguracao.WebService, $"items/" + codigoProdutoIntegracao, "")
                    .asParameterHeader(_parameterHeader)
                    .PutJsonAsync(json);
        }
        #endregion
    }
}
