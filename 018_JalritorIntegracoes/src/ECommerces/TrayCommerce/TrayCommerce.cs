/*
 * Connects the program's own e-commerce entities to the Tray Commerce REST API through one
 * instance that holds a base URL and an access token. Writes and authentication go to classes in
 * the Metodos namespace. Reads build a query-string dictionary, send a GET through Comunicacao,
 * deserialize the JSON into Model types and map them into Entidades objects. Every direct request
 * carries the stored token as access_token, and GeraTokenAcesso fills tokens in the configuration
 * it is given without changing this instance's token. Most read methods pass exceptions to
 * TrayCommerceHelper.TrataErro and then return whatever result was built so far, while
 * RetornaFormasPagamento also rethrows.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util.API;
using Jalritor.Integracoes.ECommerces.TrayCommerce.Model;
using Jalritor.Integracoes.ECommerces.TrayCommerce.Metodos;

namespace Jalritor.Integracoes.ECommerces.TrayCommerce
{
    /// <summary>
    /// Holds the connection data and does no caching, so each call creates fresh Comunicacao or
    /// Metodos objects and sends its own requests.
    /// </summary>
    internal class TrayCommerce
    {
        /// <summary>
        /// Base address given to every Comunicacao and Metodos object, with endpoint paths such as
        /// "/orders/" added per call.
        /// </summary>
        private string urlComunicacao;
        /// <summary>
        /// Sent as access_token on every direct GET and handed to the Metodos classes, so it must
        /// already be valid when any other method is called.
        /// </summary>
        private string token;

        /// <summary>
        /// Stores both values as given, with no checks and no request made.
        /// </summary>
        public TrayCommerce(string urlComunicacao, string token)
        {
            this.urlComunicacao = urlComunicacao;
            this.token = token;
        }

        /// <summary>
        /// Runs a full Auth only when both the access token and the refresh token are empty, and
        /// runs RefreshAuth when either one is present. It returns the same configuration object it
        /// received, so any new token values come from what Acesso does with it.
        /// </summary>
        public Entidades.ECommerceConfiguracao GeraTokenAcesso(Entidades.ECommerceConfiguracao eCommerceConfiguracao)
        {
            if (string.IsNullOrEmpty(eCommerceConfiguracao.AccessTokenTrayCommerce) && string.IsNullOrEmpty(eCommerceConfiguracao.RefreshTokenTrayCommerce))
            {
                new Metodos.Acesso(urlComunicacao).Auth(eCommerceConfiguracao);
            }
            else
            {
                new Metodos.Acesso(urlComunicacao).RefreshAuth(eCommerceConfiguracao);
            }
            return eCommerceConfiguracao;
        }

        /// <summary>
        /// Exactly one variant with CodProdutosGradeTipo 0 is treated as a product without a grid,
        /// so only the variant call runs, using the existing CodigoProdutoIntegracao. A null
        /// Variantes list makes the ?.Count test false and takes the else branch.
        /// </summary>
        public Entidades.Produto IntegrarProduto(Entidades.Produto produto, Entidades.ECommerceConfiguracao configuracao)
        {
            if (produto.Variantes?.Count == 1 && produto.Variantes[0].CodProdutosGradeTipo == 0)
            {
                produto = new Metodos.Variante(this.urlComunicacao, this.token, produto.CodigoProdutoIntegracao.ToString(), configuracao).Integrar(produto);
                // When the variant integration marks the product for deletion, the code is cleared
                // and MensagemErro is set to "EXCLUIR", which is the signal the caller receives.
                if (produto.Excluir)
                {
                    produto.CodigoProdutoIntegracao = string.Empty;
                    produto.MensagemErro = "EXCLUIR";
                }
            }
            else
            {
                // The product goes first so that the variant call is built from the
                // CodigoProdutoIntegracao on the returned product, not the one that came in.
                produto = new Metodos.Produto(this.urlComunicacao, this.token, configuracao).Integrar(produto);
                produto = new Metodos.Variante(this.urlComunicacao, this.token, produto.CodigoProdutoIntegracao.ToString(), configuracao).Integrar(produto);
            }
            return produto;
        }

        /// <summary>
        /// Passes the note to Metodos.Nota and returns whatever object Integrar gives back.
        /// </summary>
        public Entidades.Nota IntegrarNota(Entidades.Nota nota, Entidades.ECommerceConfiguracao configuracao)
        {
            nota = new Metodos.Nota(this.urlComunicacao, this.token, configuracao).Integrar(nota);
            return nota;
        }
        /// <summary>
        /// Nothing is returned, so any result must reach the caller through the pedido object
        /// itself.
        /// </summary>
        public void IntegrarPedido(Entidades.Pedido pedido, Entidades.ECommerceConfiguracao configuracao)
        {
            new Metodos.Pedido(this.urlComunicacao, this.token, configuracao).Integrar(pedido);
        }

        /// <summary>
        /// Loads the whole order through RetornaPedido and keeps only its StatusId, so it costs a
        /// full "/complete" request.
        /// </summary>
        public int? RetornaStatusPedido(string idPedido)
        {
            Entidades.Pedido pedido = this.RetornaPedido(new Entidades.PedidoFiltros() { CodigoPedido = idPedido });
            return pedido.StatusId;
        }

        /// <summary>
        /// Reads one page of products. The filters' zero-based page index is sent one higher, and
        /// the index the caller gave is echoed back in the result.
        /// </summary>
        public Entidades.ProdutoIntegradoRetorno RetornaProdutos(Entidades.ProdutoIntegradoFiltros produtoIntegradoFiltros)
        {
            Entidades.ProdutoIntegradoRetorno produtoIntegradoRetorno = new Entidades.ProdutoIntegradoRetorno();
            Dictionary<string, object> queryString = new Dictionary<string, object>();
            queryString.Add("access_token", this.token);
            queryString.Add("limit", produtoIntegradoFiltros.RegistrosPorPagina);
            // The API page is one-based, so PaginaCorrente 0 is sent as page=1.
            queryString.Add("page", produtoIntegradoFiltros.PaginaCorrente + 1);
            // The name is wrapped in percent signs for a partial match, for example "cam" is sent
            // as "%cam%".
            if (!string.IsNullOrEmpty(produtoIntegradoFiltros.Nome)) queryString.Add("name", "%" + produtoIntegradoFiltros.Nome + "%");
            // The SKU filter is sent as the product id, which matches the mapping below where SKU
            // is filled with that same id.
            if (!string.IsNullOrEmpty(produtoIntegradoFiltros.SKU)) queryString.Add("id", produtoIntegradoFiltros.SKU);

            try
            {
                ProductsList productsList = new ProductsList();
                string ret = new Comunicacao(this.urlComunicacao, "/products/", "").GetAsync(queryString);
                productsList = JsonHelper.DeserializeObject<ProductsList>(ret);

                // Product code and SKU both take the product id, and each variant's code, SKU and
                // description all take the variant id as text.
                produtoIntegradoRetorno.ListaProdutosIntegrados = productsList.Products.Select(prod => new Entidades.ProdutoIntegrado()
                {
                    CodigoProdutoIntegracao = prod.Product.id,
                    SKU = prod.Product.id,
                    Produto = prod.Product.name,
                    ListaVariantes = prod.Product.Variant.Select(var => new ProdutoVarianteIntegrado()
                    {
                        CodigoVarianteIntegracao = var.id.ToString(),
                        SKU = var.id.ToString(),
                        Descricao = var.id.ToString()
                    }).ToList()
                }).ToList();
                // The total comes from the API paging block, while Pagina and RegistrosPorPagina
                // are copied from the filters, so Pagina stays zero-based.
                produtoIntegradoRetorno.TotalProdutos = productsList.paging.total;
                produtoIntegradoRetorno.Pagina = produtoIntegradoFiltros.PaginaCorrente;
                produtoIntegradoRetorno.RegistrosPorPagina = produtoIntegradoFiltros.RegistrosPorPagina;
            }
            catch (Exception ex)
            {
                TrayCommerceHelper.TrataErro(ex);
            }
            return produtoIntegradoRetorno;
        }

        /// <summary>
        /// Reads one page of orders inside a date range, newest id first. The page size is checked
        /// before any request is made.
        /// </summary>
        public Entidades.PedidoRetorno RetornaPedidos(Entidades.PedidoFiltros pedidoFiltros)
        {
            Entidades.PedidoRetorno pedidoRetorno = new Entidades.PedidoRetorno();
            // A page size above 50 or equal to 0 throws at once, and this throw happens outside
            // the try block, so TrataErro is not called for it.
            if (pedidoFiltros.RegistrosPorPagina > 50 || pedidoFiltros.RegistrosPorPagina == 0) throw new Exception("Sua loja Tray Commerce pode retornar no máximo 50 pedidos por consulta.");
            Dictionary<string, object> queryString = new Dictionary<string, object>();
            String datas = string.Empty;
            queryString.Add("access_token", this.token);
            queryString.Add("limit", pedidoFiltros.RegistrosPorPagina);
            queryString.Add("page", pedidoFiltros.PaginaCorrente + 1);
            if (!string.IsNullOrEmpty(pedidoFiltros.Status)) queryString.Add("status", pedidoFiltros.Status);
            // The date parameter is "start,end" in yyyy-MM-dd. A missing bound becomes
            // DateTime.MinValue or MaxValue, so with no dates at all the range is
            // "0001-01-01,9999-12-31".
            if (pedidoFiltros.DataInicial != null) datas = ConversorHelper.Date(pedidoFiltros.DataInicial.ToString()).ToString("yyyy-MM-dd");
            else datas = DateTime.MinValue.ToString("yyyy-MM-dd");
            if (pedidoFiltros.DataFinal != null) datas = datas + "," + ConversorHelper.Date(pedidoFiltros.DataFinal.ToString()).ToString("yyyy-MM-dd");
            else datas = datas + "," + DateTime.MaxValue.ToString("yyyy-MM-dd");
            queryString.Add("date", datas);
            // The sort value id_desc asks for the highest order ids first.
            queryString.Add("sort", "id_desc");

            try
            {
                OrdersList ordersList = new OrdersList();
                string ret = new Comunicacao(this.urlComunicacao, "/orders/", "").GetAsync(queryString);
                ordersList = JsonHelper.DeserializeObject<OrdersList>(ret);

                // All three paging values are read from the response rather than from the filters,
                // so Pagina here is what the API reports, unlike in RetornaProdutos.
                pedidoRetorno.TotalPedidos = ordersList.paging.total;
                pedidoRetorno.Pagina = ordersList.paging.page;
                pedidoRetorno.RegistrosPorPagina = ordersList.paging.limit;
                // The list endpoint gives a summary only: CompradorNome holds customer_id, the
                // date has its dashes turned into slashes, and ValorTotal is total plus interest,
                // so "100.00" and "5.50" give 105.50.
                pedidoRetorno.ListaPedidos = ordersList.Orders.Select(ped => new Entidades.Pedido()
                {
                    Id = ped.Order.id,
                    Numero = ped.Order.id,
                    CompradorNome = ped.Order.customer_id,
                    CompradorTelefone = "",
                    DataCriacaoString = ped.Order.date.Replace("-", "/"),
                    Status = ped.Order.status,
                    ValorTotal = ConversorHelper.Decimal_SeparadorPonto(ped.Order.total) + ConversorHelper.Decimal_SeparadorPonto(ped.Order.interest)
                }).ToList();
            }
            catch (Exception ex)
            {
                TrayCommerceHelper.TrataErro(ex);
            }

            return pedidoRetorno;
        }

        /// <summary>
        /// Collects every order status across all pages. Errors go to TrataErro and the statuses
        /// gathered so far are still returned.
        /// </summary>
        public List<Entidades.Status> RetornaStatus()
        {
            List<Entidades.Status> lstStatus = new List<Entidades.Status>();
            Model.Status retornoStatus;
            int paginas, i;

            try
            {
                retornoStatus = ConsultaStatus();
                lstStatus.AddRange(retornoStatus.OrderStatuses.Select(status => new Entidades.Status()
                {
                    Id = status.OrderStatus.id,
                    Descricao = status.OrderStatus.status
                }).ToList());

                // The page count is the total divided by the fixed page size of 50, rounded up. A
                // total of 120 gives 3, so pages 2 and 3 are fetched after the first, and a total
                // of 50 or less skips the loop.
                paginas = ConversorHelper.Int(Math.Ceiling((decimal)retornoStatus.paging.total / 50));
                for (i = 2; i <= paginas; i++)
                {
                    lstStatus.AddRange(ConsultaStatus(i).OrderStatuses.Select(status => new Entidades.Status()
                    {
                        Id = status.OrderStatus.id,
                        Descricao = status.OrderStatus.status
                    }).ToList());
                }
            }
            catch (Exception ex)
            {
                TrayCommerceHelper.TrataErro(ex);
            }

            // Distinct removes repeats only as far as the equality defined for Entidades.Status
            // allows.
            List<Entidades.Status> lstStatusRetorno = lstStatus.Distinct().ToList();
            return lstStatusRetorno;
        }

        /// <summary>
        /// The page size of 50 here has to match the divisor used in RetornaStatus, or pages would
        /// be skipped or fetched twice.
        /// </summary>
        private Model.Status ConsultaStatus(int pagina = 1)
        {
            Dictionary<string, object> queryString = new Dictionary<string, object>();
            queryString.Add("access_token", this.token);
            queryString.Add("limit", 50);
            queryString.Add("page", pagina);
            string retorno = new Comunicacao(this.urlComunicacao, "/orders/statuses", "").GetAsync(queryString);
            return JsonHelper.DeserializeObject<Model.Status>(retorno);
        }

        /// <summary>
        /// Returns a fixed "-1" Personalizado entry followed by the active credit and order payment
        /// methods. Union drops repeats using the equality defined for FormaPagamento.
        /// </summary>
        public List<Entidades.FormaPagamento> RetornaFormasPagamento()
        {
            Model.PaymentMethodsRoot paymentMethodsRoot;
            List<Entidades.FormaPagamento> lstFormasPagamento;

            try
            {
                paymentMethodsRoot = ConsultaFormasPagamento();
                lstFormasPagamento = new List<Entidades.FormaPagamento>() { new Entidades.FormaPagamento() { Id = "-1", Descricao = "Personalizado" } };
                lstFormasPagamento.AddRange(paymentMethodsRoot.PaymentMethods.credit.Select(payment => new Entidades.FormaPagamento()
                {
                    Id = payment.id,
                    Descricao = payment.display_name
                }).Union(paymentMethodsRoot.PaymentMethods.order.Select(payment => new Entidades.FormaPagamento()
                {
                    Id = payment.id,
                    Descricao = payment.display_name
                })
                ).ToList());
            }
            catch (Exception ex)
            {
                TrayCommerceHelper.TrataErro(ex);
                // The rethrow means the caller never gets a partial list, and it is also what lets
                // lstFormasPagamento count as assigned at the return.
                throw ex;
            }

            return lstFormasPagamento;
        }

        /// <summary>
        /// Every call reads the same fixed "/payments/methods/1/active" path with only the token as
        /// a parameter.
        /// </summary>
        private Model.PaymentMethodsRoot ConsultaFormasPagamento(int pagina = 1)
        {
            Dictionary<string, object> queryString = new Dictionary<string, object>();
            queryString.Add("access_token", this.token);
            string retorno = new Comunicacao(this.urlComunicacao, "/payments/methods/1/active", "").GetAsync(queryString);
            return JsonHelper.DeserializeObject<Model.PaymentMethodsRoot>(retorno);
        }

        /// <summary>
        /// The whole category tree comes back in one request, and an error leaves the list empty
        /// after TrataErro.
        /// </summary>
        public List<Entidades.Categoria> RetornaCategoria()
        {
            Dictionary<string, object> queryString = new Dictionary<string, object>();
            string ret = string.Empty;
            queryString.Add("access_token", this.token);

            List<Entidades.Categoria> categorias = new List<Entidades.Categoria>();
            try
            {
                ret = new Comunicacao(this.urlComunicacao, "/categories/tree/", "").GetAsync(queryString);
                Model.Categories categories = JsonHelper.DeserializeObject<Model.Categories>(ret);
                categorias = MontaCategorias(categories.Category.Select(x => x.category).ToList());
            }
            catch (Exception ex)
            {
                TrayCommerceHelper.TrataErro(ex);
            }

            return categorias;
        }

        /// <summary>
        /// Turns each node into a Categoria with its ids written as text, then calls itself on the
        /// node's children, so the depth of the result matches the depth of the tree.
        /// </summary>
        private List<Entidades.Categoria> MontaCategorias(List<Model.Category> categorias)
        {
            List<Entidades.Categoria> lstCategorias = new List<Entidades.Categoria>();
            Entidades.Categoria categoria;

            foreach (Model.Category item in categorias)
            {
                categoria = new Entidades.Categoria()
                {
                    Cod = item.id.ToString(),
                    Descricao = item.name,
                    CodCategoriaPai = item.parent_id.ToString()
                };
                // A node with null children leaves CategoriasFilhas unset, which is what stops the
                // recursion.
                if (item.children != null) categoria.CategoriasFilhas = this.MontaCategorias(item.children.Select(x => x.Category).ToList());

                lstCategorias.Add(categoria);
            }

            return lstCategorias;
        }

        /// <summary>
        /// Loads one order from "/orders/{CodigoPedido}/complete" and maps its customer, addresses,
        /// items, totals and payments. On error it returns the Pedido built so far, which may be
        /// the empty one created first.
        /// </summary>
        public Entidades.Pedido RetornaPedido(Entidades.PedidoFiltros filtros)
        {
            Entidades.Pedido pedido = new Entidades.Pedido();
            Dictionary<string, object> queryString = new Dictionary<string, object>();
            String datas = string.Empty;
            queryString.Add("access_token", this.token);

            try
            {
                OrderComplete orderComplete = new OrderComplete();

                string ret = new Comunicacao(this.urlComunicacao, "/orders/" + filtros.CodigoPedido + "/complete", "").GetAsync(queryString);
                orderComplete = JsonHelper.DeserializeObject<OrderComplete>(ret);

                // This default address comes from the customer record. Its phone is the cellphone,
                // or the landline when the cellphone is empty.
                Entidades.Endereco endereco = new Entidades.Endereco()
                {
                    Id = 0,
                    Logradouro = orderComplete.Order.Customer.address,
                    Numero = orderComplete.Order.Customer.number,
                    Complemento = orderComplete.Order.Customer.complement,
                    Bairro = orderComplete.Order.Customer.neighborhood,
                    Cidade = orderComplete.Order.Customer.city,
                    CEP = TextoHelper.SomenteNumeros(orderComplete.Order.Customer.zip_code),
                    Telefone = string.IsNullOrEmpty(orderComplete.Order.Customer.cellphone) ? orderComplete.Order.Customer.phone : orderComplete.Order.Customer.cellphone,
                    Estado = orderComplete.Order.Customer.state
                };

                // Customer addresses whose type is "1" become delivery addresses. Estado is taken
                // from the customer record, not from each address.
                IEnumerable<Entidades.Endereco> enderecoEntrega = orderComplete.Order.Customer.CustomerAddresses.Where(end => end.CustomerAddress.type == "1")
                .Select(end => new Entidades.Endereco()
                {
                    Id = ConversorHelper.Int(end.CustomerAddress.id),
                    Logradouro = end.CustomerAddress.address,
                    Numero = end.CustomerAddress.number,
                    Complemento = end.CustomerAddress.complement,
                    Bairro = end.CustomerAddress.neighborhood,
                    Cidade = end.CustomerAddress.city,
                    CEP = TextoHelper.SomenteNumeros(end.CustomerAddress.zip_code),
                    Estado = orderComplete.Order.Customer.state
                });

                // Customer addresses whose type is "0" are gathered the same way as payment
                // addresses.
                IEnumerable<Entidades.Endereco> enderecoPagamento = orderComplete.Order.Customer.CustomerAddresses.Where(end => end.CustomerAddress.type == "0")
                .Select(end => new Entidades.Endereco()
                {
                    Id = ConversorHelper.Int(end.CustomerAddress.id),
                    Logradouro = end.CustomerAddress.address,
                    Numero = end.CustomerAddress.number,
                    Complemento = end.CustomerAddress.complement,
                    Bairro = end.CustomerAddress.neighborhood,
                    Cidade = end.CustomerAddress.city,
                    CEP = TextoHelper.SomenteNumeros(end.CustomerAddress.zip_code),
                    Estado = orderComplete.Order.Customer.state
                });

                // A customer type of 0 maps to Fisica and any other value to Juridica. Delivery
                // and payment addresses use the first matching entry, or the default address when
                // there is none.
                Entidades.Comprador comprador = new Entidades.Comprador()
                {
                    Nome = orderComplete.Order.Customer.name,
                    TipoPessoa = ConversorHelper.Int(orderComplete.Order.Customer.type) == 0 ? TipoPessoa.Fisica : TipoPessoa.Juridica,
                    CPF = TextoHelper.SomenteNumeros(orderComplete.Order.Customer.cpf),
                    CNPJ = TextoHelper.SomenteNumeros(orderComplete.Order.Customer.cnpj),
                    Email = orderComplete.Order.Customer.email,
                    EnderecoDefault = endereco,
                    EnderecoEntrega = enderecoEntrega.Count() > 0 ? enderecoEntrega.FirstOrDefault() : endereco,
                    EnderecoPagamento = enderecoPagamento.Count() > 0 ? enderecoPagamento.FirstOrDefault() : endereco,
                    DataNascimento = ConversorHelper.DateNull(orderComplete.Order.Customer.birth_date)
                };

                // A variant_id above 0 becomes the item's integration code and sets
                // ProdutoVariante. Otherwise product_id is used, so a variant_id of "0" falls back
                // to the product.
                List<Entidades.PedidoItem> pedidoItens = orderComplete.Order.ProductsSold.Select(item => new Entidades.PedidoItem()
                {
                    Nome = item.ProductsSold.name,
                    CodigoIntegracao = ConversorHelper.Int(item.ProductsSold.variant_id) > 0 ? item.ProductsSold.variant_id.ToString() : item.ProductsSold.product_id.ToString(),
                    Quantidade = ConversorHelper.Decimal_SeparadorPonto(item.ProductsSold.quantity),
                    Preco = ConversorHelper.Decimal_SeparadorPonto(item.ProductsSold.price),
                    ProdutoVariante = ConversorHelper.Int(item.ProductsSold.variant_id) > 0 ? true : false
                }).ToList();

                // The total discount adds four things: the discount field, the payment-method rate
                // with its sign flipped, partial_total times the customer discount rate, and the
                // coupon discount if there is a coupon.
                decimal toPedido = ConversorHelper.Decimal_SeparadorPonto(orderComplete.Order.partial_total);
                decimal toDesconto = ConversorHelper.Decimal_SeparadorPonto(orderComplete.Order.discount);
                decimal toTaxa = ConversorHelper.Decimal_SeparadorPonto(orderComplete.Order.payment_method_rate) * -1;
                decimal percOutrosDescontos = ConversorHelper.Decimal_SeparadorPonto(orderComplete.Order.Customer.discount);
                // For example, partial_total 200, discount 10, rate 4 and customer rate 0.05 give
                // 10 - 4 + 10 = 16, and a coupon of 5 raises it to 21.
                toDesconto = toDesconto + toTaxa + (toPedido * percOutrosDescontos);
                if (orderComplete.Order.coupon != null) toDesconto = toDesconto + ConversorHelper.Decimal_SeparadorPonto(orderComplete.Order.coupon.discount);

                // The creation date joins the date, with its dashes turned into slashes, to the
                // hour. Freight counts as Correio only when shipment_value is above 0. Status
                // checks look for "FINALIZADO" and "CANCELADO" in the status text, and the tax id
                // and name of the intermediary come from the first marketplace order, if there is
                // one.
                pedido = new Entidades.Pedido()
                {
                    Id = orderComplete.Order.id,
                    Numero = orderComplete.Order.id,
                    DataCriacao = ConversorHelper.Date(orderComplete.Order.date.Replace("-", "/") + " " + orderComplete.Order.hour),
                    CompradorNome = orderComplete.Order.Customer.name,
                    CompradorTelefone = string.IsNullOrEmpty(orderComplete.Order.Customer.cellphone) ? orderComplete.Order.Customer.phone : orderComplete.Order.Customer.cellphone,
                    ValorFrete = ConversorHelper.Decimal_SeparadorPonto(orderComplete.Order.shipment_value),
                    TipoFrete = ConversorHelper.Decimal_SeparadorPonto(orderComplete.Order.shipment_value) > 0 ? TipoFrete.Correio : TipoFrete.SemFrete,

                    ValorDescontos = toDesconto,
                    ValorAcrescimos = ConversorHelper.Decimal_SeparadorPonto(orderComplete.Order.interest),
                    ValorTotal = ConversorHelper.Decimal_SeparadorPonto(orderComplete.Order.total),
                    Status = orderComplete.Order.status,
                    StatusId = ConversorHelper.Int(orderComplete.Order.OrderStatus.id),
                    TipoStatus = orderComplete.Order.status.Contains("FINALIZADO") ? TipoStatus.Aprovado : TipoStatus.Aguardando,
                    Situacao = orderComplete.Order.status.Contains("CANCELADO") ? TipoSituacao.Cancelado : TipoSituacao.Confirmado,
                    Comprador = comprador,
                    ListaPedidoItens = pedidoItens,
                    EntregarPara = "",
                    Transportador = orderComplete.Order.shipment.Trim(),
                    FormaDeEnvio = orderComplete.Order.shipment,
                    FormaDePagamento = orderComplete.Order.store_note,
                    BandeiraCartao = "",
                    Observacoes = orderComplete.Order.customer_note,
                    CNPJIntermediador = TextoHelper.SomenteNumeros(orderComplete.Order.MarketplaceOrder.FirstOrDefault()?.Marketplaceorder.marketplace_document),
                    IdentificacaoCadastroIntermediador = orderComplete.Order.MarketplaceOrder.FirstOrDefault()?.Marketplaceorder.marketplace_name,
                    QuantidadeParcelas = ConversorHelper.Int(orderComplete.Order.installment),
                    CodigoFuncionarioIntegracao = orderComplete.Order.point_sale
                };

                // When the order has payment records, only the first one is mapped. The card type
                // comes from store_note with accents removed and letters in upper case, giving
                // Credito for CREDITO, Debito for DEBITO, and null otherwise.
                if (orderComplete.Order.Payment.Count > 0)
                {
                    string formaPagamento = TextoHelper.RemoveAcentos(ConversorHelper.String(orderComplete.Order.store_note)).ToUpper();
                    pedido.Pagamentos = new List<Pagamento>()
                    {
                        new Pagamento()
                        {
                            // The NSU is 12 characters starting 5 past "NSU:". A note "ref NSU:
                            // 123456789012" finds "NSU:" at 4 and reads from 9, giving
                            // "123456789012".
                            Descricao = orderComplete.Order.Payment.FirstOrDefault().Payment.method,
                            Id = ConversorHelper.Int(orderComplete.Order.Payment.FirstOrDefault().Payment.payment_method_id),
                            NSU = orderComplete.Order.Payment.FirstOrDefault().Payment.note.Contains("NSU:") ? TextoHelper.Substring(orderComplete.Order.Payment.FirstOrDefault().Payment.note,orderComplete.Order.Payment.FirstOrDefault().Payment.note.IndexOf("NSU:") + 5,12) : "",
                            Valor = ConversorHelper.Decimal_SeparadorPonto(orderComplete.Order.Payment.FirstOrDefault().Payment.value),
                            Data = ConversorHelper.Date(orderComplete.Order.Payment.FirstOrDefault().Payment.date, "yyyy-MM-dd"),
                            TipoCartao = formaPagamento.Contains("CREDITO") ? Jalritor.Util.TipoCartao.Credito : formaPagamento.Contains("DEBITO") ? Jalritor.Util.TipoCartao.Debito : null as Jalritor.Util.TipoCartao?
                        }
                    };
                }
                else if (!TextoHelper.RemoveAcentos(orderComplete.Order.payment_method.ToUpper()).Contains("CARTAO"))
                {
                    // With no payment records and a payment method that does not contain CARTAO,
                    // one payment of the full order total is built. A card method with no records
                    // leaves Pagamentos unset.
                    pedido.Pagamentos = new List<Pagamento>()
                        {
                            new Pagamento()
                            {
                                Descricao = ConversorHelper.String(orderComplete.Order.payment_method),
                                Id = ConversorHelper.Int(orderComplete.Order.payment_method_id),
                                NSU = "",
                                Valor = ConversorHelper.Decimal_SeparadorPonto(orderComplete.Order.total),
                                Data = ConversorHelper.Date(orderComplete.Order.date, "yyyy-MM-dd"),
                            }
                        };
                }
            }
            catch (Exception ex)
            {
                // Errors end here, after TrataErro, and the method then returns the pedido as it
                // stands.
                TrayCommerceHelper.TrataErro(ex);
            }
            return pedido;
        }
    }
}
