/*
 * Connects the integration layer to a store that speaks a SOAP API with session logins. It pushes
 * products and reads product lists, order lists and single orders. Every public method first calls
 * Metodos.Login.GetSessionID with the constructor's url, login and senha, stores the envelope in
 * loginResponse and takes the session id from it, so no session is reused between calls. The read
 * methods share one pipeline: fill a request model, serialize it, wrap it with
 * Magento_2_0Helper.GeraEnvelope, post it through ComunicacaoSOAP, check it with TrataErro,
 * reshape it with a RemoveTags helper, deserialize it, then map it into the shared Entidades
 * types.
 */
using Evvavex.Util;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.Magento_2_0.Metodos;
using Jalritor.Integracoes.ECommerces.Magento_2_0.Model;
using Jalritor.Util.API;
using System;
using System.Linq;
using System.Xml;
using Produto = Jalritor.Integracoes.ECommerces.Entidades.Produto;

namespace Jalritor.Integracoes.ECommerces.Magento_2_0
{
    /// <summary>
    /// Holds only the connection details and the latest login envelope. The envelope is replaced on
    /// every public call, so it always reflects whichever method ran last.
    /// </summary>
    class Magento_2_0
    {
        private Model.LoginResponse.Envelope loginResponse;
        private string url;
        private string login;
        private string senha;
        /// <summary>
        /// Stores the credentials without contacting the store; the first network traffic happens
        /// in whichever public method runs first.
        /// </summary>
        public Magento_2_0(string url, string login, string senha)
        {
            this.url = url;
            this.login = login;
            this.senha = senha;
        }

        /// <summary>
        /// Pushes one product in up to three steps that share one session id. Variants go first
        /// when the list has any entries, then the product itself, then images. Each step returns a
        /// product, and the next step works on that returned instance, not on the argument as first
        /// passed in.
        /// </summary>
        public Produto IntegrarProduto(Produto produto, ECommerceConfiguracao configuracao)
        {
            var metodoLogin = new Metodos.Login();
            this.loginResponse = metodoLogin.GetSessionID(url, login, senha);

            var sessionID = loginResponse.Body.loginResponse.loginReturn;


            if (produto.Variantes.Count() > 0)
                produto = new Variante(url, sessionID, configuracao).Integrar(produto);

            produto = new Metodos.Produto(url, sessionID, configuracao).Integrar(produto);

            // Images are sent only when CodigoProdutoIntegracao, read after the product step,
            // converts to an int above zero. A code converting to 123 lets the image step run,
            // while one converting to 0 skips it and returns the product as it is.
            if (ConversorHelper.Int(produto.CodigoProdutoIntegracao) > 0)
                produto = new Imagem(url, sessionID, produto.CodigoProdutoIntegracao.ToString()).Integrar(produto);

            return produto;

        }

        /// <summary>
        /// Lists products, optionally narrowed by SKU and by a name fragment; both filters can be
        /// sent in one request. Unlike the order methods, the login runs inside the try, so a login
        /// failure is also rewrapped by the catch.
        /// </summary>
        public ProdutoIntegradoRetorno RetornaProdutos(ProdutoIntegradoFiltros produtoIntegradoFiltros)
        {
            var retorno = new ProdutoIntegradoRetorno();

            try
            {
                var metodoLogin = new Metodos.Login();
                this.loginResponse = metodoLogin.GetSessionID(url, login, senha);

                var sessionID = loginResponse.Body.loginResponse.loginReturn;

                var xmlDoc = new XmlDocument();
                var productList = new ProductListRequest.catalogProductList();
                var productListResponse = new ProductListResponse.Envelope();

                productList.sessionId = sessionID;

                if (!string.IsNullOrEmpty(produtoIntegradoFiltros.SKU))
                {
                    // The SKU goes out as a plain key/value pair, with no operator, unlike the
                    // name filter below.
                    productList.filters.filter = new ProductListRequest.catalogProductListFiltersItem[1];
                    productList.filters.filter[0] = new ProductListRequest.catalogProductListFiltersItem
                    {
                        key = "sku",
                        value = produtoIntegradoFiltros.SKU
                    };
                }

                if (!string.IsNullOrEmpty(produtoIntegradoFiltros.Nome))
                {
                    // The name goes in complex_filter with a like operator and wildcards on both
                    // sides. A Nome of camisa is sent as %camisa%, so it matches any name that
                    // contains that text.
                    productList.filters.complex_filter = new ProductListRequest.catalogProductListFiltersItem1[1];
                    productList.filters.complex_filter[0] = new ProductListRequest.catalogProductListFiltersItem1
                    {
                        key = "name",
                        value = new ProductListRequest.catalogProductListFiltersItemValue
                        {
                            key = "like",
                            value = "%" + produtoIntegradoFiltros.Nome + "%"
                        }
                    };
                }

                xmlDoc = Evvavex.Serialization.Xml.XmlHelper.Serialize(productList);
                xmlDoc = Metodos.Magento_2_0Helper.GeraEnvelope(xmlDoc);

                // The request goes to the same url used for login. TrataErro inspects the raw
                // reply before RemoveTagsProdutos reshapes it, so error handling sees the response
                // exactly as received.
                xmlDoc = new ComunicacaoSOAP(url).Comunicar(xmlDoc);
                Metodos.Magento_2_0Helper.TrataErro(xmlDoc);
                xmlDoc = Metodos.Magento_2_0Helper.RemoveTagsProdutos(xmlDoc);
                productListResponse = Evvavex.Serialization.Xml.XmlHelper.Deserialize<ProductListResponse.Envelope>(xmlDoc);


                // Each storeView entry becomes one ProdutoIntegrado carrying the remote product_id
                // as a string, along with the SKU and the name.
                retorno.ListaProdutosIntegrados = productListResponse.Body.catalogProductListResponse.storeView.Select(prod => new ProdutoIntegrado
                {
                    CodigoProdutoIntegracao = prod.product_id.ToString(),
                    SKU = prod.sku,
                    Produto = prod.name
                }).ToList();

                // TotalProdutos is the number of items in this reply. Pagina and
                // RegistrosPorPagina are copied unchanged from the filters, not read from the
                // response.
                retorno.TotalProdutos = retorno.ListaProdutosIntegrados.Count();
                retorno.Pagina = produtoIntegradoFiltros.PaginaCorrente;
                retorno.RegistrosPorPagina = produtoIntegradoFiltros.RegistrosPorPagina;
            }
            catch (Exception ex)
            {
                // Rethrows with the same message and the original exception as InnerException, so
                // the failing step's details stay reachable.
                throw new Exception(ex.Message, ex);
            }

            return retorno;
        }

        /// <summary>
        /// Lists orders filtered by status and by a creation-date range. Login and filter building
        /// run before the try, so a failed login or a date conversion error reaches the caller
        /// unwrapped. Only the SOAP exchange and the mapping are rewrapped.
        /// </summary>
        public PedidoRetorno RetornaPedidos(PedidoFiltros pedidoFiltros)
        {
            var pedidoRetorno = new PedidoRetorno();

            var metodoLogin = new Metodos.Login();
            this.loginResponse = metodoLogin.GetSessionID(url, login, senha);

            var sessionID = loginResponse.Body.loginResponse.loginReturn;

            var xmlDoc = new XmlDocument();
            var salesOrderList = new SalesOrderListRequest.salesOrderList();
            var salesOrderListResponse = new SalesOrderListResponse.Envelope();

            salesOrderList.sessionId = sessionID;

            if (!string.IsNullOrEmpty(pedidoFiltros.Status))
            {
                // Status is sent as an exact key/value filter, and only when it is non-empty.
                salesOrderList.filters.filter = new System.Collections.Generic.List<SalesOrderListRequest.salesOrderListFiltersItem>();
                salesOrderList.filters.filter.Add(new SalesOrderListRequest.salesOrderListFiltersItem
                {
                    key = "status",
                    value = pedidoFiltros.Status
                });
            }


            // complex_filter is created even when neither date is given, so in that case the
            // serializer sees an empty list.
            salesOrderList.filters.complex_filter = new System.Collections.Generic.List<SalesOrderListRequest.salesOrderListFiltersItem1>();
            // The start date is converted through ToString and ConversorHelper.Date, then sent at
            // midnight as yyyy-MM-dd 00:00:00, dropping any time of day it carried.
            if (pedidoFiltros.DataInicial != null)
            {
                salesOrderList.filters.complex_filter.Add(new SalesOrderListRequest.salesOrderListFiltersItem1
                {
                    key = "created_at",
                    value = new SalesOrderListRequest.salesOrderListFiltersItemValue
                    {
                        key = "from",
                        value = ConversorHelper.Date(pedidoFiltros.DataInicial.ToString()).ToString("yyyy-MM-dd 00:00:00")
                    }
                });
            }


            // The end date is sent at 23:59:59, so orders created late on that last day still fall
            // inside the bound. With both dates set, two created_at entries, one keyed from and
            // one keyed to, form the range.
            if (pedidoFiltros.DataFinal != null)
            {
                salesOrderList.filters.complex_filter.Add(new SalesOrderListRequest.salesOrderListFiltersItem1
                {
                    key = "created_at",
                    value = new SalesOrderListRequest.salesOrderListFiltersItemValue
                    {
                        key = "to",
                        value = ConversorHelper.Date(pedidoFiltros.DataFinal.ToString()).ToString("yyyy-MM-dd 23:59:59")
                    }
                });
            }

            try
            {
                xmlDoc = Evvavex.Serialization.Xml.XmlHelper.Serialize(salesOrderList);
                xmlDoc = Metodos.Magento_2_0Helper.GeraEnvelope(xmlDoc);

                xmlDoc = new ComunicacaoSOAP(url).Comunicar(xmlDoc);
                Metodos.Magento_2_0Helper.TrataErro(xmlDoc);

                // The list reply gets its own tag-removal helper, distinct from the product and
                // single-order ones, and it runs after TrataErro for the same reason as in
                // RetornaProdutos.
                xmlDoc = Metodos.Magento_2_0Helper.RemoveTagsListaPedidos(xmlDoc);

                salesOrderListResponse = Evvavex.Serialization.Xml.XmlHelper.Deserialize<SalesOrderListResponse.Envelope>(xmlDoc);

                // TotalPedidos counts the orders in this reply. As with products, the paging
                // fields are echoed from the filters.
                pedidoRetorno.TotalPedidos = salesOrderListResponse.Body.SalesOrderListResponse.Result.Item.Count();
                pedidoRetorno.Pagina = pedidoFiltros.PaginaCorrente;
                pedidoRetorno.RegistrosPorPagina = pedidoFiltros.RegistrosPorPagina;

                // Id takes Increment_id and Numero takes Order_id. The date is kept as the store's
                // string with dashes turned into slashes, so yyyy-MM-dd becomes yyyy/MM/dd without
                // being parsed.
                pedidoRetorno.ListaPedidos = salesOrderListResponse.Body.SalesOrderListResponse.Result.Item.Select(ped => new Pedido
                {
                    Id = ped.Increment_id,
                    Numero = ped.Order_id.ToString(),
                    CompradorNome = ped.Billing_name,
                    CompradorTelefone = ped.Telephone,
                    CompradorCPFCNPJ = ped.Customer_taxvat,
                    DataCriacaoString = ped.Created_at.Replace("-", "/"),
                    Status = ped.Status,
                    ValorTotal = ped.Grand_total
                }).ToList();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }

            return pedidoRetorno;
        }

        /// <summary>
        /// Reads one order by its code and maps it into a Pedido with its items, buyer and three
        /// addresses. clienteCPFCPNJ is used only as a fallback when the store returns no
        /// customer_taxvat.
        /// </summary>
        public Pedido RetornaPedido(PedidoFiltros filtros, string clienteCPFCPNJ)
        {
            var pedido = new Pedido();

            var metodoLogin = new Metodos.Login();
            this.loginResponse = metodoLogin.GetSessionID(url, login, senha);

            var sessionID = loginResponse.Body.loginResponse.loginReturn;

            var xmlDoc = new XmlDocument();
            var salesOrderinfo = new SalesOrderInfoRequest.salesOrderInfo();

            var salesOrderinfoResponse = new SalesOrderInfoResponse.Envelope();

            salesOrderinfo.sessionId = sessionID;
            // The order code is sent as typed, keeping its leading zeros and any suffix.
            salesOrderinfo.orderIncrementId = filtros.CodigoPedido;

            try
            {
                xmlDoc = Evvavex.Serialization.Xml.XmlHelper.Serialize(salesOrderinfo);
                xmlDoc = Metodos.Magento_2_0Helper.GeraEnvelope(xmlDoc);

                xmlDoc = new ComunicacaoSOAP(url).Comunicar(xmlDoc);
                Metodos.Magento_2_0Helper.TrataErro(xmlDoc);
                xmlDoc = Metodos.Magento_2_0Helper.RemoveTagsPedido(xmlDoc);

                salesOrderinfoResponse = Evvavex.Serialization.Xml.XmlHelper.Deserialize<SalesOrderInfoResponse.Envelope>(xmlDoc);

                //converte os dados do pedido no formato de retorno do pedidos
                var itensPedido = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.items.Where(item => item.product_type == "simple").Select(item => new PedidoItem
                {
                    Nome = item.name,
                    CodigoIntegracao = item.product_id.ToString(),
                    SKU = item.sku,
                    Quantidade = item.qty_ordered,
                    Preco = item.price
                }).ToList();

            
                // When a configurable line has the same SKU as a simple item, the item takes that
                // line's price and is flagged as a variant. For example, a simple line priced 0
                // with a configurable line of that SKU priced 59.90 ends up at 59.90. If several
                // configurable lines match, the first one wins.
                foreach (var item in itensPedido)
                {
                    if (salesOrderinfoResponse.Body.salesOrderInfoResponse.result.items.Where(x => x.product_type == "configurable" && x.sku == item.SKU).Any())
                    {
                        item.Preco = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.items.Where(x => x.product_type == "configurable" && x.sku == item.SKU).First().price;
                        item.ProdutoVariante = true;
                    }
                }

                var enderecoCobranca = new string[4];
                // The street arrives as one string with newline-separated lines, which are read by
                // position below. Rua A, 123 and Apto 4 on three lines give Logradouro, Numero and
                // Complemento and leave Bairro empty; lines past the fourth are ignored.
                enderecoCobranca = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.billing_address.street.Split('\n');

                var enderecoEntrega = new string[4];
                enderecoEntrega = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.shipping_address.street.Split('\n');

                // The store's taxvat wins when it is non-empty. The digits-only result then
                // decides the buyer's person type and document fields below.
                var cpfCnpjCliente = string.IsNullOrEmpty(salesOrderinfoResponse.Body.salesOrderInfoResponse.result.customer_taxvat) ? clienteCPFCPNJ : salesOrderinfoResponse.Body.salesOrderInfoResponse.result.customer_taxvat;
                cpfCnpjCliente = Evvavex.Util.TextoHelper.SomenteNumeros(cpfCnpjCliente);

                // Increment_id is cut at its first dash, so 100000123-1 gives 100000123. Freight
                // is Pago only when shipping_amount is above zero. The discount is stored as its
                // absolute value, so -15.50 becomes 15.50. Status closed gives Concluido and any
                // other status gives Aberto, while canceled gives Cancelado, so a canceled order
                // ends up both Aberto and Cancelado. A document of 11 characters fills CPF as
                // Fisica, one longer than 11 fills CNPJ as Juridica, and a shorter one leaves both
                // empty as Fisica. EnderecoPagamento repeats the billing data used for
                // EnderecoDefault.
                pedido = new Pedido
                {
                    Id = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.increment_id.Split('-')[0],
                    Numero = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.order_id,
                    DataCriacao = ConversorHelper.Date(salesOrderinfoResponse.Body.salesOrderInfoResponse.result.created_at.Replace("-", "/")),
                    CompradorNome = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.customer_firstname + " " + salesOrderinfoResponse.Body.salesOrderInfoResponse.result.customer_lastname,
                    CompradorTelefone = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.shipping_address.telephone,
                    ValorFrete = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.shipping_amount,
                    TipoFrete = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.shipping_amount > 0 ? TipoFrete.Pago : TipoFrete.Gratis,
                    ValorDescontos = Math.Abs(salesOrderinfoResponse.Body.salesOrderInfoResponse.result.discount_amount),
                    ValorTotal = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.grand_total,
                    Status = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.status,
                    TipoStatus = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.status == "closed" ? TipoStatus.Concluido : TipoStatus.Aberto,
                    Situacao = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.status == "canceled" ? TipoSituacao.Cancelado : TipoSituacao.Normal,
                    Comprador = new Comprador
                    {
                        Nome = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.customer_firstname + " " + salesOrderinfoResponse.Body.salesOrderInfoResponse.result.customer_lastname,
                        TipoPessoa = cpfCnpjCliente.Count() > 11 ? TipoPessoa.Juridica : TipoPessoa.Fisica,
                        CPF = cpfCnpjCliente.Count() == 11 ? cpfCnpjCliente : "",
                        CNPJ = cpfCnpjCliente.Count() > 11 ? cpfCnpjCliente : "",
                        Email = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.customer_email,
                        EnderecoDefault = new Endereco
                        {
                            Id = ConversorHelper.Int(salesOrderinfoResponse.Body.salesOrderInfoResponse.result.billing_address.address_id),
                            Logradouro = enderecoCobranca.Count() > 0 ? enderecoCobranca[0] : string.Empty,
                            Numero = enderecoCobranca.Count() > 1 ? enderecoCobranca[1] : string.Empty,
                            Complemento = enderecoCobranca.Count() > 2 ? enderecoCobranca[2] : string.Empty,
                            Bairro = enderecoCobranca.Count() > 3 ? enderecoCobranca[3] : string.Empty,
                            Cidade = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.billing_address.city,
                            CEP = Evvavex.Util.TextoHelper.SomenteNumeros(salesOrderinfoResponse.Body.salesOrderInfoResponse.result.billing_address.postcode),
                            Telefone = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.billing_address.telephone,
                            Estado = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.billing_address.region
                        },
                        EnderecoEntrega = new Endereco
                        {
                            Id = ConversorHelper.Int(salesOrderinfoResponse.Body.salesOrderInfoResponse.result.shipping_address.address_id),
                            Logradouro = enderecoEntrega.Count() > 0 ? enderecoEntrega[0] : string.Empty,
                            Numero = enderecoEntrega.Count() > 1 ? enderecoEntrega[1] : string.Empty,
                            Complemento = enderecoEntrega.Count() > 2 ? enderecoEntrega[2] : string.Empty,
                            Bairro = enderecoEntrega.Count() > 3 ? enderecoEntrega[3] : string.Empty,
                            Cidade = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.shipping_address.city,
                            CEP = Evvavex.Util.TextoHelper.SomenteNumeros(salesOrderinfoResponse.Body.salesOrderInfoResponse.result.shipping_address.postcode),
                            Telefone = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.shipping_address.telephone,
                            Estado = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.shipping_address.region
                        },
                        EnderecoPagamento = new Endereco
                        {
                            Id = ConversorHelper.Int(salesOrderinfoResponse.Body.salesOrderInfoResponse.result.billing_address.address_id),
                            Logradouro = enderecoCobranca.Count() > 0 ? enderecoCobranca[0] : string.Empty,
                            Numero = enderecoCobranca.Count() > 1 ? enderecoCobranca[1] : string.Empty,
                            Complemento = enderecoCobranca.Count() > 2 ? enderecoCobranca[2] : string.Empty,
                            Bairro = enderecoCobranca.Count() > 3 ? enderecoCobranca[3] : string.Empty,
                            Cidade = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.billing_address.city,
                            CEP = Evvavex.Util.TextoHelper.SomenteNumeros(salesOrderinfoResponse.Body.salesOrderInfoResponse.result.billing_address.postcode),
                            Telefone = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.billing_address.telephone,
                            Estado = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.billing_address.region
                        }
                    },
                    ListaPedidoItens = itensPedido,
                    EntregarPara = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.shipping_address.firstname + " " + salesOrderinfoResponse.Body.salesOrderInfoResponse.result.shipping_address.lastname,
                    FormaDeEnvio = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.shipping_description + " Método: " + salesOrderinfoResponse.Body.salesOrderInfoResponse.result.shipping_method,
                    FormaDePagamento = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.payment.method,
                    BandeiraCartao = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.payment.cc_type,
                    Observacoes = salesOrderinfoResponse.Body.salesOrderInfoResponse.result.payment.additional_information
                };
            }
            catch (Exception ex)
            {
                // If the reply lacks billing_address, shipping_address or payment, reading their
                // members throws a NullReferenceException, which is wrapped here like any other
                // failure.
                throw new Exception(ex.Message, ex);
            }

            return pedido;
        }
    }
}
