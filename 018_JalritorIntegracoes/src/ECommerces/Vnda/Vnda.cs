/*
 * Connects the shared e-commerce entities to the Vnda REST API v2. It lists products and orders,
 * reads a single order with its client and shipping address, and pushes a product with its
 * variants and images. The constructor builds one bearer authorization header from the configured
 * token, and every request goes through Comunicacao with that header against the configured
 * WebService. Query filters are built into dictionaries, and list calls read their totals from the
 * x-pagination response header. Product pushes run in order, Metodos.Produto then Variante then
 * Imagem, each taking the product returned by the step before. Read methods pass exceptions to
 * VndaHelper.TratarErro and, if it returns, give back the partly filled result.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Vnda.Metodos;
using Jalritor.Integracoes.ECommerces.Vnda.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Evvavex.Serialization.Json;
using Evvavex.Util;

namespace Jalritor.Integracoes.ECommerces.Vnda
{
    internal class Vnda
    {
        private ECommerceConfiguracao _eCommerceConfiguracao;
        /// <summary>
        /// Filled once by the constructor and shared by every request here and by the Metodos
        /// classes created below.
        /// </summary>
        private ParameterHeader _parameterHeader = new Util.API.Entidades.ParameterHeader();

        public Vnda(ECommerceConfiguracao eCommerceConfiguracao)
        {
            _eCommerceConfiguracao = eCommerceConfiguracao;


            _parameterHeader.Name = "authorization";
            _parameterHeader.Value = "Bearer " + eCommerceConfiguracao.TokenVNDA;
            // SecurityProtocol is process-wide, so creating a Vnda sets TLS 1.2 for every
            // ServicePointManager connection in the process, not only these calls.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12;
        }

        /// <summary>
        /// Searches products with the filter's name, SKU and page, then maps each product and its
        /// variants to the shared entities.
        /// </summary>
        public ProdutoIntegradoRetorno RetornaProdutos(ProdutoIntegradoFiltros produtoIntegradoFiltros)
        {
            ProdutoIntegradoRetorno produtoIntegradoRetorno = new ProdutoIntegradoRetorno();
            try
            {
                var dicionario = MontaDicionarioConsultarProdutos(produtoIntegradoFiltros);
                var items = GetItems(dicionario);

                // The product SKU is filled with the product id, the same value as
                // CodigoProdutoIntegracao; only the variants keep Vnda's sku.
                produtoIntegradoRetorno.ListaProdutosIntegrados = items.Products.results.Select(prod => new ProdutoIntegrado()
                {
                    CodigoProdutoIntegracao = prod.id.ToString(),
                    SKU = prod.id.ToString(),
                    Produto = prod.name,
                    ListaVariantes = prod.variants.Select(var => new ProdutoVarianteIntegrado()
                    {
                        SKU = var.sku,
                        CodigoVarianteIntegracao = var.id.ToString(),
                        Descricao = var.name,
                    }).ToList()

                }).ToList();

                // With the x-pagination header, the total is the server's total_count. Without it,
                // the total is this page's count: 20 results give 20.
                produtoIntegradoRetorno.TotalProdutos = items.Pagination != null ? items.Pagination.total_count : produtoIntegradoRetorno.ListaProdutosIntegrados.Count();
                // Pagina echoes the zero-based page from the filter, while the request sent
                // PaginaCorrente + 1.
                produtoIntegradoRetorno.Pagina = produtoIntegradoFiltros.PaginaCorrente;
                produtoIntegradoRetorno.RegistrosPorPagina = produtoIntegradoFiltros.RegistrosPorPagina;
            }
            catch (System.Net.WebException ex)
            {
                VndaHelper.TratarErro(ex);
            }
            catch (Exception ex)
            {
                VndaHelper.TratarErro(ex.Message);
            }

            return produtoIntegradoRetorno;
        }

        /// <summary>
        /// Each step returns the product for the next one. The variant and image steps run only
        /// when the product step leaves a positive code and no error message.
        /// </summary>
        public Entidades.Produto IntegrarProduto(Entidades.Produto produto)
        {

            VndaHelper.AjustaProduto(produto);
            // True only when the product already has a positive code, is not being deleted, and
            // every variant is new (code 0) and kept; an empty variant list also passes
            // TrueForAll. Example: code "57" with two variants at code 0 gives true, so the
            // Variante step below is skipped.
            bool consultarID = produto.Variantes.TrueForAll(x => x.CodigoVarianteIntegracao.Int() == 0 && x.Excluir == false) && produto.CodigoProdutoIntegracao.Int() > 0 && produto.Excluir == false;

            produto = new Metodos.Produto(_eCommerceConfiguracao, _parameterHeader).Integrar(produto, consultarID);

            if (produto.CodigoProdutoIntegracao.Int() > 0 && string.IsNullOrWhiteSpace(produto.MensagemErro))
            {
                if (consultarID == false)
                    produto = new Variante(_eCommerceConfiguracao, _parameterHeader, produto.CodigoProdutoIntegracao).Integrar(produto);

                // Images are handled unless the product is marked for deletion. Even then, they
                // are handled when QuantidadeVariantes equals the number of variants in the list.
                if (produto.Excluir == false || produto.QuantidadeVariantes == produto.Variantes.Count())
                {
                    List<int> variantesIds = new List<int>();

                    // Built after the Variante step, so codes it set are included. Variants with
                    // code 0 or marked Excluir are left out.
                    foreach (ProdutoVariante var in produto.Variantes)
                        if (var.CodigoVarianteIntegracao.Int() > 0 && var.Excluir == false)
                            variantesIds.Add(var.CodigoVarianteIntegracao.Int());

                    produto = new Imagem(_eCommerceConfiguracao, _parameterHeader, produto.CodigoProdutoIntegracao, variantesIds).Integrar(produto);
                }
            }
            return produto;
        }

        /// <summary>
        /// Lists orders for a date range and page, then fetches each order's client to fill the
        /// buyer's name and phone, so N orders cost N + 1 requests.
        /// </summary>
        public PedidoRetorno RetornaPedidos(PedidoFiltros pedidoFiltros)
        {
            PedidoRetorno pedidoRetorno = new PedidoRetorno();

            try
            {
                // The status filter is applied here, not by the API. Paging is dropped from the
                // query, and the fetched orders are filtered by exact status text.
                bool filtroStatus = !string.IsNullOrWhiteSpace(pedidoFiltros.Status);

                var dicionario = MontaDicionarioConsultarPedidos(pedidoFiltros, !filtroStatus);
                var getOrders = GetOrders(dicionario);

                if (filtroStatus)
                    getOrders.Orders = getOrders.Orders.Where(x => x.status == pedidoFiltros.Status).ToList();

                foreach(var order in  getOrders.Orders)
                {
                    var client = GetClient(order.client_id);
                    order.NomeCliente = client.first_name + " " + client.last_name;
                    order.TelefoneCliente = client.phone_area + " " + client.phone;
                }

                // Id and Numero both take the order code, and DataCriacaoString takes updated_at.
                pedidoRetorno.ListaPedidos = getOrders.Orders.Select(ped => new Pedido()
                {
                    Id = ped.code,
                    Numero = ped.code,
                    CompradorNome = ped.NomeCliente,
                    CompradorTelefone = ped.TelefoneCliente,
                    DataCriacaoString = ped.updated_at,
                    Status = ped.status,
                    ValorTotal = ped.total.Decimal_SeparadorPonto()

                }).ToList();

                // The header total is used only without a status filter. With one, the total is
                // the number of orders that passed the filter: 4 of 30 orders matching gives 4.
                pedidoRetorno.TotalPedidos = getOrders.Pagination != null && !filtroStatus ? getOrders.Pagination.total_count : pedidoRetorno.ListaPedidos.Count();
                pedidoRetorno.Pagina = pedidoFiltros.PaginaCorrente;
                pedidoRetorno.RegistrosPorPagina = pedidoFiltros.RegistrosPorPagina;

            }
            catch (System.Net.WebException ex)
            {
                VndaHelper.TratarErro(ex);
            }
            catch (Exception ex)
            {
                VndaHelper.TratarErro(ex.Message);
            }

            return pedidoRetorno;
        }


        /// <summary>
        /// Reads one order by code, with its shipping address and its client, and maps them to a
        /// Pedido. On an exception, the empty Pedido created first is returned if
        /// VndaHelper.TratarErro returns.
        /// </summary>
        public Pedido RetornaPedido(PedidoFiltros pedidoFiltros)
        {
            Pedido pedido = new Pedido();

            try
            {
                var pedidolResponse = GetOrder(pedidoFiltros.CodigoPedido);

                var clienteResponse = GetClient(pedidolResponse.client_id);

                string cpf = string.Empty;
                string cnpj = string.Empty;
                // Trim drops the joining space when a name part is missing or empty.
                string nome = (clienteResponse.first_name + " " + clienteResponse.last_name).Trim();
                var tipoPessoa = TipoPessoa.PessoaFisica;

                // cpf wins when present. cnpj is used only when cpf is blank, and it switches the
                // buyer to PessoaJuridica. With both blank, the buyer stays PessoaFisica with
                // empty documents.
                if (!string.IsNullOrWhiteSpace(clienteResponse.cpf))
                    cpf = clienteResponse.cpf;
                else if (!string.IsNullOrWhiteSpace(clienteResponse.cnpj))
                {
                    cnpj = clienteResponse.cnpj;
                    tipoPessoa = TipoPessoa.PessoaJuridica;
                }
                var comprador = new Comprador()
                {
                    Nome = nome,
                    TipoPessoa = tipoPessoa,
                    CPF = cpf,
                    CNPJ = cnpj,
                    Email = clienteResponse.email,
                };

                // Without a shipping address, the buyer gets no default address and EntregarPara
                // stays empty.
                if (pedidolResponse.shipping_address != null)
                {
                    var endereco = new Entidades.Endereco()
                    {
                        Id = pedidolResponse.shipping_address.id,
                        Logradouro = pedidolResponse.shipping_address.street_name,
                        Numero = pedidolResponse.shipping_address.street_number,
                        Complemento = pedidolResponse.shipping_address.complement,
                        Bairro = pedidolResponse.shipping_address.neighborhood,
                        Cidade = pedidolResponse.shipping_address.city,
                        CEP = pedidolResponse.shipping_address.zip,
                        Telefone = pedidolResponse.shipping_address.first_phone_area + " " + pedidolResponse.shipping_address.first_phone,
                        Estado = pedidolResponse.shipping_address.state,
                        PontoReferencia = pedidolResponse.shipping_address.reference
                    };

                    comprador.EnderecoDefault = endereco;
                }

                // Every item is flagged as a variant and keyed by variant_id, with quantity and
                // price parsed from strings.
                var pedidoItens = pedidolResponse.items.Select(item => new PedidoItem()
                {
                    Nome = item.product_name,
                    CodigoIntegracao = item.variant_id.ToString(),
                    Quantidade = item.quantity.Decimal_SeparadorPonto(),
                    Preco = item.price.Decimal_SeparadorPonto(),
                    ProdutoVariante = true
                }).ToList();

                // TipoFrete is cast from 9 when there is no shipping address, from 2 when
                // shipping_price is above zero, and from 1 otherwise: "15.90" gives 2 and "0.00"
                // gives 1. Situacao is cast from 67 for status "canceled" and from 78 otherwise.
                // TipoStatus is always Aberto, and DataCriacao comes from updated_at.
                pedido = new Pedido()
                {
                    Id = pedidolResponse.code,
                    Numero = pedidolResponse.code,
                    DataCriacao = pedidolResponse.updated_at.Date(),
                    CompradorNome = nome,
                    CompradorTelefone = (clienteResponse.phone_area + " " + clienteResponse.phone).Trim(),
                    ValorFrete = pedidolResponse.shipping_price.Decimal_SeparadorPonto(),
                    TipoFrete = (TipoFrete)(pedidolResponse.shipping_address == null ? 9 : pedidolResponse.shipping_price.Decimal_SeparadorPonto() > 0 ? 2 : 1),
                    ValorDescontos = pedidolResponse.discount_price.Decimal_SeparadorPonto(),
                    ValorTotal = pedidolResponse.total.Decimal_SeparadorPonto(),
                    Status = pedidolResponse.status,
                    TipoStatus = TipoStatus.Aberto,
                    Situacao = (TipoSituacao)(pedidolResponse.status == "canceled" ? 67 : 78),
                    Comprador = comprador,
                    ListaPedidoItens = pedidoItens,
                    EntregarPara = pedidolResponse.shipping_address != null ? (pedidolResponse.shipping_address.first_name + " " + pedidolResponse.shipping_address.last_name).Trim() : string.Empty,
                    FormaDeEnvio = pedidolResponse.shipping_label,
                    FormaDePagamento = pedidolResponse.payment_method,
                    MeioDePagamento = string.Empty,
                    BandeiraCartao = string.Empty,
                    Observacoes = pedidolResponse.delivery_message
                };

            }
            catch (System.Net.WebException ex)
            {
                VndaHelper.TratarErro(ex);
            }
            catch (Exception ex)
            {
                VndaHelper.TratarErro(ex.Message);
            }

            return pedido;
        }


        /// <summary>
        /// Builds the order list query. Dates are sent only when DataInicial is set, and paging
        /// only when asked for and RegistrosPorPagina is positive.
        /// </summary>
        private Dictionary<string, object> MontaDicionarioConsultarPedidos(PedidoFiltros pedidoFiltros, bool paginacao)
        {
            Dictionary<string, object> dicionario = new Dictionary<string, object>();

            if (pedidoFiltros.DataInicial != null)
            {
                // Dates go through ToString and Date() to reach yyyy-MM-dd. Without DataFinal,
                // finish is today, and a DataFinal on its own is ignored.
                dicionario.Add("start", pedidoFiltros.DataInicial.ToString().Date().ToString("yyyy-MM-dd"));
                if (pedidoFiltros.DataFinal != null)
                    dicionario.Add("finish", pedidoFiltros.DataFinal.ToString().Date().ToString("yyyy-MM-dd"));
                else
                    dicionario.Add("finish", DateTime.Now.ToString("yyyy-MM-dd"));
            }

            if (paginacao && pedidoFiltros.RegistrosPorPagina > 0)
            {
                // The API's page is one-based: PaginaCorrente 0 is sent as page 1.
                dicionario.Add("page", (pedidoFiltros.PaginaCorrente + 1));
                dicionario.Add("per_page", (pedidoFiltros.RegistrosPorPagina));
            }


            return dicionario;
        }

        /// <summary>
        /// Builds the product search query. An empty name or SKU adds no key, and paging follows
        /// the same one-based rule as orders.
        /// </summary>
        private Dictionary<string, object> MontaDicionarioConsultarProdutos(ProdutoIntegradoFiltros produtoIntegradoFiltros)
        {
            Dictionary<string, object> dicionario = new Dictionary<string, object>();

            if (!string.IsNullOrWhiteSpace(produtoIntegradoFiltros.Nome))
                dicionario.Add("term", produtoIntegradoFiltros.Nome);
            if (!string.IsNullOrWhiteSpace(produtoIntegradoFiltros.SKU))
                dicionario.Add("ids", produtoIntegradoFiltros.SKU.Int());

            if (produtoIntegradoFiltros.RegistrosPorPagina > 0)
            {
                dicionario.Add("page", (produtoIntegradoFiltros.PaginaCorrente + 1));
                dicionario.Add("per_page", (produtoIntegradoFiltros.RegistrosPorPagina));
            }

            return dicionario;
        }

        /// <summary>
        /// GET /api/v2/products/search with the query dictionary. Pagination is optional and comes
        /// from the first x-pagination header value; the products come from the body.
        /// </summary>
        internal GetItems GetItems(Dictionary<string, object> dicionario)
        {
            var responseWithHeader = new Comunicacao(_eCommerceConfiguracao.WebService, "/api/v2/products/search", "")
                .asParameterHeader(_parameterHeader).GetAsyncWithHeaders(dicionario);

            var result = new GetItems();

            // Without this header, Pagination stays null and RetornaProdutos falls back to
            // counting the page.
            if (responseWithHeader.Headers.Contains("x-pagination"))
            {
                var paginationString = responseWithHeader.Headers.GetValues("x-pagination").FirstOrDefault();
                result.Pagination = JsonHelper.DeserializeObject<Pagination>(paginationString);

            }

            result.Products = JsonHelper.DeserializeObject<ProductsResponse>(responseWithHeader.Json);

            return result;
        }

        /// <summary>
        /// Same pattern for /api/v2/orders, except that the body is a JSON array of order
        /// summaries.
        /// </summary>
        private GetOrders GetOrders(Dictionary<string, object> dicionario)
        {
            var responseWithHeader = new Comunicacao(_eCommerceConfiguracao.WebService, "/api/v2/orders", "")
              .asParameterHeader(_parameterHeader).GetAsyncWithHeaders(dicionario);

            var result = new GetOrders();

            if (responseWithHeader.Headers.Contains("x-pagination"))
            {
                var paginationString = responseWithHeader.Headers.GetValues("x-pagination").FirstOrDefault();
                result.Pagination = JsonHelper.DeserializeObject<Pagination>(paginationString);
            }

            result.Orders = JsonHelper.DeserializeObjectList<OrdersResponse>(responseWithHeader.Json);

            return result;
        }

        /// <summary>
        /// One GET per client id, made for every listed order and for each single order read.
        /// </summary>
        private ClientResponse GetClient(int id)
        {

            var response = new Comunicacao(_eCommerceConfiguracao.WebService, $"/api/v2/clients/{id}", "")
                .asParameterHeader(_parameterHeader).GetAsync();

            return JsonHelper.DeserializeObject<ClientResponse>(response);
        }

        private OrderResponse GetOrder(string code)
        {

            var dicionario = new Dictionary<string, object>();
            // Asks Vnda to include shipping_address in the reply; RetornaPedido uses it for the
            // address, freight type and recipient.
            dicionario.Add("include_shipping_address", "true");

            var response = new Comunicacao(_eCommerceConfiguracao.WebService, "/api/v2/orders/" + code, "")
               .asParameterHeader(_parameterHeader).GetAsync(dicionario);

            return JsonHelper.DeserializeObject<OrderResponse>(response);
        }

    }
}
