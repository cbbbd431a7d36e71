/*
 * Connects the local store data to one NuvemShop store through its REST API: it obtains an access
 * token, pushes products with their variants and images, and reads back product lists, order lists
 * and single orders mapped into the shared e-commerce entities. The constructor fixes the store
 * URL, token and User-Agent, and every later call reuses them, so an instance is tied to a single
 * store and credential. Product pushes are delegated to the Produto, Variante and Imagem classes
 * in the Metodos namespace, in that order. Each read method catches web and general errors, hands
 * the message to NuvemShopHelper.TrataErro, and then returns whatever result object it had built.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.NuvemShop.Metodos;
using Jalritor.Integracoes.ECommerces.NuvemShop.Model;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using Produto = Jalritor.Integracoes.ECommerces.Entidades.Produto;

namespace Jalritor.Integracoes.ECommerces.NuvemShop
{
    /// <summary>
    /// Holds the per-store settings shared by every request method; GeraTokenAcesso is the only
    /// method that does not use them.
    /// </summary>
    class NuvemShop
    {
        /// <summary>
        /// Set once in the constructor and sent as the User-Agent header on every API call.
        /// </summary>
        private string userAgent = string.Empty;
        /// <summary>
        /// Base address for all API calls; endpoint paths such as "/products/" or "/orders/{id}"
        /// are appended by Comunicacao.
        /// </summary>
        private string urlComunicacao = string.Empty;
        /// <summary>
        /// Access token sent as "bearer &lt;token&gt;" in the Authentication header of each
        /// request.
        /// </summary>
        private string token = string.Empty;

        public NuvemShop(int userIdNuvemShop, string abreviaturaEmpresa, string emailEmpresa, string token)
        {
            userAgent = string.Format("{0} ({1})", TextoHelper.RemoveAcentos(abreviaturaEmpresa), emailEmpresa);
            urlComunicacao = string.Format("https://api.nuvemshop.com.br/v1/{0}", userIdNuvemShop);
            this.token = token;
        }

        /// <summary>
        /// Exchanges the authorization code held in the configuration for an access token and user
        /// id, writes both back into that same object and returns it; on failure the object comes
        /// back without those updates.
        /// </summary>
        public ECommerceConfiguracao GeraTokenAcesso(ECommerceConfiguracao eCommerceConfiguracao)
        {
            string response = string.Empty;
            // Form body for the token request; ClientSecret and Code are concatenated as they are,
            // without URL encoding.
            string urlParameters = "client_id=" + eCommerceConfiguracao.ClientID.ToString() + "&client_secret=" + eCommerceConfiguracao.ClientSecret + "&grant_type=authorization_code&code=" + eCommerceConfiguracao.Code;
            try
            {
                // Sets TLS 1.2 on ServicePointManager, a process-wide setting that also affects
                // every later HttpWebRequest in the application.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                HttpWebRequest httpWebRequest = WebRequest.Create(@"https://www.nuvemshop.com.br/apps/authorize/token") as HttpWebRequest;
                httpWebRequest.Method = "POST";
                httpWebRequest.ContentType = "application/x-www-form-urlencoded";
                // The form body must be written and the stream closed before GetResponse is
                // called, since that is when the request is sent.
                StreamWriter streamWriter = new StreamWriter(httpWebRequest.GetRequestStream());

                streamWriter.Write(urlParameters);
                streamWriter.Close();

                StreamReader streamReader = new StreamReader(httpWebRequest.GetResponse().GetResponseStream());
                response = streamReader.ReadToEnd();

                streamReader.Close();
                httpWebRequest.GetResponse().Close();


                // The same JSON is parsed twice: first as an error shape and then as a token. The
                // error is raised only when both error and error_description are filled, and it
                // reaches the general catch below.
                ErroGetToken erroGetToken = JsonHelper.DeserializeObject<ErroGetToken>(response);
                if (!string.IsNullOrEmpty(erroGetToken.error) && !string.IsNullOrEmpty(erroGetToken.error_description))
                    throw new Exception(erroGetToken.error_description);

                Model.TokenResponse tokenResponse = JsonHelper.DeserializeObject<TokenResponse>(response);

                // Only these two fields of the token response are kept on the configuration.
                eCommerceConfiguracao.TokenNuvemShop = tokenResponse.access_token;
                eCommerceConfiguracao.UserIDNuvemShop = ConversorHelper.Int(tokenResponse.user_id);
            }
            catch (WebException webEx)
            {
                // On an HTTP error the body of the error response, when there is one, replaces the
                // generic exception text so the API's own message reaches TrataErro.
                string message = webEx.Message;
                if (webEx.Response != null)
                {
                    using (var errorResponse = new StreamReader(webEx.Response.GetResponseStream()))
                    {
                        message = errorResponse.ReadToEnd();
                    }
                }
                NuvemShopHelper.TrataErro(message);
            }
            catch (Exception ex)
            {
                NuvemShopHelper.TrataErro(ex);
            }

            return eCommerceConfiguracao;
        }

        /// <summary>
        /// Pushes one product in three steps that depend on each other: the product itself, then
        /// its variants, then its images, each step receiving the product returned by the one
        /// before.
        /// </summary>
        public Produto IntegrarProduto(Produto produto, ECommerceConfiguracao configuracao)
        {
            // Lets the helper adjust the product before any request is built from it.
            NuvemShopHelper.AjustaProduto(produto);
            produto = new Metodos.Produto(urlComunicacao, token, userAgent, configuracao).Integrar(produto);
            // Variants and images need the id the store assigned to the product, so they run only
            // when that id converts to a positive integer and the product step left no error
            // message.
            if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) > 0 && string.IsNullOrEmpty(produto.MensagemErro))
            {
                produto = new Metodos.Variante(urlComunicacao, token, userAgent, ConversorHelper.Int(produto.CodigoProdutoIntegracao), configuracao).Integrar(produto);
                // Images are sent unless the product is marked for deletion and its declared
                // variant count differs from its variant list, e.g. Excluir true with
                // QuantidadeVariantes 3 and two variants skips them.
                if (!produto.Excluir || produto.QuantidadeVariantes == produto.Variantes.Count())
                    produto = new Metodos.Imagem(urlComunicacao, token, userAgent, ConversorHelper.Int(produto.CodigoProdutoIntegracao)).Integrar(produto);
            }
            return produto;
        }

        /// <summary>
        /// Sends a single image for a product already in the store, identified by the store's
        /// product id as text.
        /// </summary>
        public void IntegrarImagemProduto(ProdutoImagem imagem, string codigoProdutoIntegracao)
        {
            new Metodos.Imagem(urlComunicacao, token, userAgent, ConversorHelper.Int(codigoProdutoIntegracao)).IntegrarImagemProduto(imagem);
        }

        /// <summary>
        /// Reads one page of products from the store and maps each one, with its variants, into
        /// ProdutoIntegrado entries; the SKU filter is applied afterwards on that page only.
        /// </summary>
        public ProdutoIntegradoRetorno RetornaProdutos(ProdutoIntegradoFiltros produtoIntegradoFiltros)
        {
            ProdutoIntegradoRetorno produtoIntegradoRetorno = new ProdutoIntegradoRetorno();

            List<ParameterHeader> lstParameters = new List<ParameterHeader>();
            lstParameters.Add(new ParameterHeader { Name = "Authentication", Value = "bearer " + token });
            lstParameters.Add(new ParameterHeader { Name = "User-Agent", Value = userAgent });

            Dictionary<string, object> Parametros = new Dictionary<string, object>();
            // Asks the API for only these fields, which are all the mapping below reads.
            Parametros.Add("fields", "id,name,variants");
            if (!string.IsNullOrEmpty(produtoIntegradoFiltros.Nome)) Parametros.Add("q", produtoIntegradoFiltros.Nome);
            // PaginaCorrente is zero-based and the API page is one-based, so 1 is added.
            Parametros.Add("page", produtoIntegradoFiltros.PaginaCorrente + 1);
            // Without a positive page size no per_page is sent and the API uses its own default.
            if (produtoIntegradoFiltros.RegistrosPorPagina > 0) Parametros.Add("per_page", produtoIntegradoFiltros.RegistrosPorPagina);

            try
            {
                List<ProductList> productList = new List<ProductList>();
                // Single GET with the query built above; only one page is requested, and later
                // pages are left to the caller's PaginaCorrente.
                string responseJson = new Comunicacao(urlComunicacao, "/products/", string.Empty).asParameterHeader(lstParameters).GetAsync(Parametros);

                productList = JsonHelper.DeserializeObject<List<ProductList>>(responseJson);

                // Each product is keyed by its store id, which is also used as its SKU. A
                // variant's description joins its option values with "/", e.g. values "Azul" and
                // "M" give "Azul/M", or an empty string when it has no values.
                produtoIntegradoRetorno.ListaProdutosIntegrados = productList.Select(prod => new ProdutoIntegrado
                {
                    CodigoProdutoIntegracao = prod.id.ToString(),
                    SKU = prod.id.ToString(),
                    Produto = prod.name.pt,
                    ListaVariantes = prod.variants.Select(var => new ProdutoVarianteIntegrado
                    {
                        CodigoVarianteIntegracao = var.id.ToString(),
                        SKU = var.sku,
                        Descricao = var.values.Count > 0 ? string.Join("/", var.values.Select(x => x.pt).ToList()) : string.Empty,
                    }).ToList()

                }).ToList();

                // The SKU filter runs locally after the download, and the product SKU is set to
                // its id. So it matches a product id or the SKU of one of its variants.
                if (!string.IsNullOrEmpty(produtoIntegradoFiltros.SKU)) produtoIntegradoRetorno.ListaProdutosIntegrados = produtoIntegradoRetorno.ListaProdutosIntegrados.Where(x => x.SKU == produtoIntegradoFiltros.SKU || x.ListaVariantes.Any(v => v.SKU == produtoIntegradoFiltros.SKU)).ToList();

                // The total counts what is left on this page after the SKU filter, not every
                // product in the store.
                produtoIntegradoRetorno.TotalProdutos = produtoIntegradoRetorno.ListaProdutosIntegrados.Count();
                // Echoes the caller's zero-based page number, not the one-based number sent to the
                // API.
                produtoIntegradoRetorno.Pagina = produtoIntegradoFiltros.PaginaCorrente;
                produtoIntegradoRetorno.RegistrosPorPagina = produtoIntegradoFiltros.RegistrosPorPagina;

            }
            catch (WebException webEx)
            {
                string message = webEx.Message;
                if (webEx.Response != null)
                {
                    using (var errorResponse = new StreamReader(webEx.Response.GetResponseStream()))
                    {
                        message = errorResponse.ReadToEnd();
                    }
                }
                NuvemShopHelper.TrataErro(message);
            }
            catch (Exception ex)
            {
                NuvemShopHelper.TrataErro(ex);
            }

            return produtoIntegradoRetorno;
        }

        /// <summary>
        /// Collects orders between DataInicial and DataFinal by moving the created_at_max bound
        /// backwards through the results and paging within a single day, then maps them into
        /// summary Pedido entries.
        /// </summary>
        public PedidoRetorno RetornaPedidos(PedidoFiltros pedidoFiltros)
        {
            List<OrderDinamica> orders = new List<OrderDinamica>();

            PedidoRetorno pedidoRetorno = new PedidoRetorno();

            // Holds the page that was fetched last; the loop takes its oldest order to decide
            // where the next request starts.
            List<OrderDinamica> listOrder = new List<OrderDinamica>();
            OrderDinamica orderLimit = new OrderDinamica();
            List<ParameterHeader> lstParameters;
            Dictionary<string, object> Parametros = new Dictionary<string, object>();

            // Page number used inside the current created_at_max day; it goes back to 0 whenever
            // the window moves to an earlier day.
            int count = 0;
            // Set when the API reports that the requested page is past the last one, so the next
            // pass moves to the day before.
            bool ultimaPag = false;


            lstParameters = new List<ParameterHeader>();
            lstParameters.Add(new ParameterHeader { Name = "Authentication", Value = "bearer " + token });
            lstParameters.Add(new ParameterHeader { Name = "User-Agent", Value = userAgent });

            //Começa da última data para não puxar mais informações do que preciosamente precisa			
            if (pedidoFiltros.DataInicial != null) Parametros.Add("created_at_min", ConversorHelper.Date(pedidoFiltros.DataInicial.ToString()).ToString("yyyy-MM-dd"));
            // Fills in the caller's filter object when no end date is given, so the caller sees
            // DataFinal changed after the call.
            if (pedidoFiltros.DataFinal == null) pedidoFiltros.DataFinal = DateTime.Now;

            // The API bounds are sent as dates only, so created_at_max covers the whole of that
            // calendar day.
            Parametros.Add("created_at_max", ConversorHelper.Date(pedidoFiltros.DataFinal.ToString()).ToString("yyyy-MM-dd"));
            if (!string.IsNullOrEmpty(pedidoFiltros.Status)) Parametros.Add("status", pedidoFiltros.Status);
            Parametros.Add("page", 0);
            // The page size is fixed at 200 here; the caller's RegistrosPorPagina is only echoed
            // in the result.
            Parametros.Add("per_page", 200);
            Parametros.Add("fields", "id,billing_name,billing_phone,total,created_at,status,number");

            try
            {
                // First request before the loop, at page 0, for the newest end of the range.
                string responseJson = new Comunicacao(urlComunicacao, "/orders/", string.Empty).asParameterHeader(lstParameters).GetAsync(Parametros);
                orders = JsonHelper.DeserializeObject<List<OrderDinamica>>(responseJson);
                listOrder = orders;

                // With a null DataInicial the lifted comparison is false and only the first page
                // is returned. The loop also stops on an empty page or a failed request once
                // orders exist.
                while (((pedidoFiltros.DataFinal >= pedidoFiltros.DataInicial)))
                {
                    // Takes the oldest order of the last page fetched. An empty page makes
                    // orderLimit null, which ends the loop.
                    orderLimit = listOrder.OrderBy(x => x.created_at).Select(x => x).FirstOrDefault();
                    if (orderLimit == null) break;

                    // If the oldest order fetched is on the same day as the current bound, the
                    // next request asks for the next page of that day. Otherwise the bound moves
                    // to that older day and paging restarts at 0.
                    if (pedidoFiltros.DataFinal.Value.Date == orderLimit.created_at.Date) Parametros["page"] = count;
                    else { count = 0; Parametros["page"] = count; }
                    // The new upper bound is the oldest order seen, e.g. a page whose oldest order
                    // is from the 8th moves the next request to created_at_max of the 8th.
                    pedidoFiltros.DataFinal = orderLimit.created_at;

                    // After a "last page" reply the current day has been read in full, so the
                    // bound moves back one day and paging restarts at 0.
                    if (ultimaPag)
                    {
                        ultimaPag = false;
                        count = 0;
                        Parametros["page"] = count;
                        pedidoFiltros.DataFinal = pedidoFiltros.DataFinal.Value.AddDays(-1);
                    }

                    Parametros["created_at_max"] = ConversorHelper.Date(pedidoFiltros.DataFinal.ToString()).ToString("yyyy-MM-dd");
                    try { responseJson = new Comunicacao(urlComunicacao, "/orders/", string.Empty).asParameterHeader(lstParameters).GetAsync(Parametros); }
                    catch (Exception ex)
                    {
                        // A "Last page is" error after the first page of a day is treated as the
                        // end of that day. responseJson then still holds the previous reply, which
                        // is parsed again below and added without duplicates.
                        if (ex.Message != null && ex.Message.Contains("Last page is") && count > 0) { ultimaPag = true; }
                        else
                        {
                            // Any other failure ends the loop and keeps what was collected, or is
                            // raised again when nothing has been collected yet.
                            if (orders.Count > 0) break;
                            throw new Exception(ex.Message);
                        }
                    }
                    listOrder = JsonHelper.DeserializeObject<List<OrderDinamica>>(responseJson);
                    // Pages overlap because the same day can be requested again, so orders are
                    // added only when their id is not already in the list.
                    orders.AddRange(listOrder.Where(x => !orders.Select(y => y.id).Contains(x.id)).ToList());
                    count++;
                }

                pedidoRetorno.TotalPedidos = orders.Count();
                // Reports the page as one-based, unlike RetornaProdutos, which echoes the caller's
                // value.
                pedidoRetorno.Pagina = pedidoFiltros.PaginaCorrente + 1;
                pedidoRetorno.RegistrosPorPagina = pedidoFiltros.RegistrosPorPagina;
                // The total is decimal text with a point separator and is converted by the
                // matching helper.
                pedidoRetorno.ListaPedidos = orders.Select(ped => new Pedido
                {
                    Id = ped.id.ToString(),
                    Numero = ped.number.ToString(),
                    CompradorNome = ped.billing_name,
                    CompradorTelefone = ped.billing_phone,
                    DataCriacaoString = ped.created_at.ToString(),
                    Status = ped.status,
                    ValorTotal = ConversorHelper.Decimal_SeparadorPonto(ped.total),
                }).ToList();

            }
            catch (WebException webEx)
            {
                string message = webEx.Message;
                if (webEx.Response != null)
                {
                    using (var errorResponse = new StreamReader(webEx.Response.GetResponseStream()))
                    {
                        message = errorResponse.ReadToEnd();
                    }
                }
                NuvemShopHelper.TrataErro(message);
            }
            catch (Exception ex)
            {
                NuvemShopHelper.TrataErro(ex);
            }

            return pedidoRetorno;
        }

        /// <summary>
        /// Loads one order by its store id and maps it into a full Pedido, with buyer, addresses,
        /// items, shipping and payment data.
        /// </summary>
        public Pedido RetornaPedido(PedidoFiltros filtros)
        {
            Pedido retorno = new Pedido();

            List<ParameterHeader> lstParameters = new List<ParameterHeader>();
            lstParameters.Add(new ParameterHeader { Name = "Authentication", Value = "bearer " + token });
            lstParameters.Add(new ParameterHeader { Name = "User-Agent", Value = userAgent });

            try
            {
                Order orders = new Order();
                // The order id from the filter is appended to the path, and the request has no
                // query parameters.
                string responseJson = new Comunicacao(urlComunicacao, "/orders/" + filtros.CodigoPedido, string.Empty).asParameterHeader(lstParameters).GetAsync();

                orders = JsonHelper.DeserializeObject<Order>(responseJson);

                // An order without customer data cannot be imported and is reported through the
                // error handler with this message.
                if (orders.customer == null)
                    throw new Exception("Não foi possível fazer a importação do pedido pois a NuvemShop não retornou os dados do cliente. Contate a NuvemShop para obter mais informações");

                // The billing address is built from the order's billing fields; NuvemShop's floor
                // is stored as the complement.
                Endereco enderecoPagamento = new Endereco
                {
                    Id = 0,
                    Logradouro = orders.billing_address,
                    Numero = orders.billing_number,
                    //Não me recordo do por que no NuvemShop o Floor está sendo utilizado como Complemento
                    Complemento = orders.billing_floor,
                    Bairro = orders.billing_locality,
                    Cidade = orders.billing_city,
                    CEP = TextoHelper.SomenteNumeros(orders.billing_zipcode),
                    Telefone = orders.billing_phone,
                    Estado = orders.billing_province

                };
                // An address is kept only if street, district, postal code, city and state are all
                // filled; the same rule is applied to the default and delivery addresses.
                if (string.IsNullOrEmpty(enderecoPagamento.Logradouro) || string.IsNullOrEmpty(enderecoPagamento.Bairro) || string.IsNullOrEmpty(enderecoPagamento.CEP)
                    || string.IsNullOrEmpty(enderecoPagamento.Cidade) || string.IsNullOrEmpty(enderecoPagamento.Estado)) enderecoPagamento = null;


                // When the customer has no default address the billing address is used instead,
                // even if it was already discarded as null. The phone falls back to the billing
                // phone.
                Endereco enderecoDefault = orders.customer.default_address == null ? enderecoPagamento : new Endereco
                {
                    Id = orders.customer.default_address.id,
                    Logradouro = orders.customer.default_address.address,
                    Numero = orders.customer.default_address.number,
                    //Não me recordo do por que no NuvemShop o Floor está sendo utilizado como Complemento                
                    Complemento = orders.customer.default_address.floor,
                    Bairro = orders.customer.default_address.locality,
                    Cidade = orders.customer.default_address.city,
                    CEP = TextoHelper.SomenteNumeros(orders.customer.default_address.zipcode),
                    Telefone = !string.IsNullOrWhiteSpace(orders.customer.default_address.phone) ? orders.customer.default_address.phone : orders.billing_phone,
                    Estado = orders.customer.default_address.province

                };
                if (enderecoDefault != null && (string.IsNullOrEmpty(enderecoDefault.Logradouro) || string.IsNullOrEmpty(enderecoDefault.Bairro) || string.IsNullOrEmpty(enderecoDefault.CEP)
                    || string.IsNullOrEmpty(enderecoDefault.Cidade) || string.IsNullOrEmpty(enderecoDefault.Estado))) enderecoDefault = null;

                // The delivery address follows the same fallback to the billing address and the
                // same phone fallback.
                Endereco enderecoEntrega = orders.shipping_address == null ? enderecoPagamento : new Endereco
                {
                    Id = orders.shipping_address.id,
                    Logradouro = orders.shipping_address.address,
                    Numero = orders.shipping_address.number,
                    //Não me recordo do por que no NuvemShop o Floor está sendo utilizado como Complemento                
                    Complemento = orders.shipping_address.floor,
                    Bairro = orders.shipping_address.locality,
                    Cidade = orders.shipping_address.city,
                    CEP = TextoHelper.SomenteNumeros(orders.shipping_address.zipcode),
                    Telefone = !string.IsNullOrWhiteSpace(orders.shipping_address.phone) ? orders.shipping_address.phone : orders.billing_phone,
                    Estado = orders.shipping_address.province

                };
                if (enderecoEntrega != null && (string.IsNullOrEmpty(enderecoEntrega.Logradouro) || string.IsNullOrEmpty(enderecoEntrega.Bairro) || string.IsNullOrEmpty(enderecoEntrega.CEP)
                    || string.IsNullOrEmpty(enderecoEntrega.Cidade) || string.IsNullOrEmpty(enderecoEntrega.Estado))) enderecoEntrega = null;

                Comprador comprador;
                // Without an identification the buyer gets only a name and e-mail. Otherwise the
                // raw length picks the person type: more than 11 characters gives Juridica with
                // the digits as CNPJ, and up to 11 gives Fisica with the digits as CPF.
                if (string.IsNullOrWhiteSpace(orders.customer.identification))
                {
                    comprador = new Comprador
                    {
                        Nome = orders.customer.name,
                        Email = orders.customer.email

                    };
                }
                else
                {
                    comprador = new Comprador
                    {
                        Nome = orders.customer.name,
                        TipoPessoa = orders.customer.identification.Length > 11 ? TipoPessoa.Juridica : TipoPessoa.Fisica,
                        CPF = orders.customer.identification.Length > 11 ? string.Empty : TextoHelper.SomenteNumeros(orders.customer.identification),
                        CNPJ = orders.customer.identification.Length > 11 ? TextoHelper.SomenteNumeros(orders.customer.identification) : string.Empty,
                        Email = orders.customer.email

                    };
                }

                // Only addresses that passed the completeness check are set on the buyer, so a
                // discarded one leaves that property as it was.
                if (enderecoDefault != null) comprador.EnderecoDefault = enderecoDefault;
                if (enderecoEntrega != null) comprador.EnderecoEntrega = enderecoEntrega;
                if (enderecoPagamento != null) comprador.EnderecoPagamento = enderecoPagamento;

                // An item's code is its variant id when that converts to a positive integer, and
                // otherwise its product id. It is flagged as a variant whenever variant_id is not
                // empty, and the parent product id is always kept.
                List<PedidoItem> pedidoItens = orders.products.Select(item => new PedidoItem
                {
                    Nome = item.name,
                    CodigoIntegracao = ConversorHelper.Int(item.variant_id) > 0 ? item.variant_id.ToString() : item.product_id.ToString(),
                    Quantidade = ConversorHelper.Decimal_SeparadorPonto(item.quantity),
                    Preco = ConversorHelper.Decimal_SeparadorPonto(item.price),
                    ProdutoVariante = !string.IsNullOrEmpty(item.variant_id),
                    SKU = item.sku,
                    CodigoIntegracaoProdutoPai = item.product_id.ToString()
                }).ToList();

                // The buyer phone prefers the delivery address phone. Freight is Fixo when the
                // owner's shipping cost is above zero and Gratis otherwise. A status containing
                // "closed" marks the order as Fatura, and one containing "cancelled" marks it
                // Cancelado.
                retorno = new Pedido
                {
                    Id = orders.id.ToString(),
                    Numero = orders.number.ToString(),
                    DataCriacao = orders.created_at,
                    CompradorNome = orders.customer.name,
                    CompradorTelefone = comprador.EnderecoEntrega != null ? comprador.EnderecoEntrega.Telefone : orders.billing_phone,
                    ValorFrete = ConversorHelper.Decimal_SeparadorPonto(orders.shipping_cost_owner),
                    TipoFrete = ConversorHelper.Decimal_SeparadorPonto(orders.shipping_cost_owner) > 0 ? TipoFrete.Fixo : TipoFrete.Gratis,
                    ValorDescontos = ConversorHelper.Decimal_SeparadorPonto(orders.discount),
                    ValorTotal = ConversorHelper.Decimal_SeparadorPonto(orders.total),
                    Status = orders.status,
                    TipoStatus = orders.status.Contains("closed") ? TipoStatus.Fatura : TipoStatus.Orcamento,
                    Situacao = orders.status.Contains("cancelled") ? TipoSituacao.Cancelado : TipoSituacao.Aberto,
                    Comprador = comprador,
                    ListaPedidoItens = pedidoItens,
                    EntregarPara = orders.shipping_address == null ? string.Empty : orders.shipping_address.name,
                    FormaDeEnvio = orders.shipping + (string.IsNullOrEmpty(orders.shipping_option) ? string.Empty : " - " + orders.shipping_option),
                    FormaDePagamento = orders.gateway,
                    MeioDePagamento = orders.payment_details == null ? string.Empty : orders.payment_details.method,
                    BandeiraCartao = orders.payment_details == null ? string.Empty : orders.payment_details.credit_card_company,
                    Observacoes = orders.owner_note == null ? string.Empty : orders.owner_note.ToString()
                };
            }
            catch (WebException webEx)
            {
                string message = webEx.Message;
                if (webEx.Response != null)
                {
                    using (var errorResponse = new StreamReader(webEx.Response.GetResponseStream()))
                    {
                        message = errorResponse.ReadToEnd();
                    }
                }
                NuvemShopHelper.TrataErro(message);
            }
            catch (Exception ex)
            {
                NuvemShopHelper.TrataErro(ex);
            }

            return retorno;
        }
    }
}
