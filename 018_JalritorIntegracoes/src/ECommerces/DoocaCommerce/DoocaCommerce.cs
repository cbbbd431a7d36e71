/*
 * Wraps the Dooca Commerce REST API for the integration layer: it pushes grades and products
 * through the Metodos classes and reads grades, grade types, products and orders with direct GET
 * requests. The constructor picks the production or sandbox base URL and keeps the token. Both
 * values are handed to every Metodos object and used to build a Bearer Authorization header on
 * each call. Integration methods chain steps, each taking the entity returned by the previous one,
 * and later steps run only when the earlier step produced a platform id and no error message. Read
 * methods deserialize the JSON reply into Model classes, map it onto Entidades objects and send
 * failures to DoocaCommerceHelper.TrataErro.
 */
using Jalritor.Integracoes.ECommerces.DoocaCommerce.Metodos;
using Jalritor.Integracoes.ECommerces.DoocaCommerce.Model;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Util.API;
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web;
using System.IO;
using Evvavex.Serialization.Json;
using Jalritor.Util.API.Entidades;

namespace Jalritor.Integracoes.ECommerces.DoocaCommerce
{
    /// <summary>
    /// Keeps no state beyond the base URL and the token, so one instance can serve many calls in
    /// sequence.
    /// </summary>
    class DoocaCommerce
    {
        string urlComunicacao; // Url base para comunicação de acordo com o tipo do ambiente (Produção ou Sandbox)
        /// <summary>
        /// Sent as a Bearer Authorization header on every request built here and passed to each
        /// Metodos constructor.
        /// </summary>
        string token;

        /// <summary>
        /// tipoAmbiente true selects the production host and false selects the sandbox host.
        /// </summary>
        public DoocaCommerce(bool tipoAmbiente, string token)
        {
            this.urlComunicacao = (tipoAmbiente ? "https://api.dooca.store/" : "https://api.sandbox.dooca.store/");
            this.token = token;
        }

        #region GRADE

        /// <summary>
        /// Efetua a integração de uma grade na plataforma Dooca Commerce
        /// </summary>
        /// <param name="grade">Grade a ser integrada</param>
        /// <returns>Retorna a grade integrada com Id de retorno na plataforma Dooca Commerce</returns>
        public Entidades.Grade IntegrarGrade(Entidades.Grade grade)
        {
            // Creates the grade first, because the returned object carries the
            // CodigoGradeIntegracao that GradeTipo needs in order to attach its values to that
            // grade.
            grade = new Metodos.Grade(urlComunicacao, token).Integrar(grade);

            // Grade types are sent only when the grade got a positive id and no error text.
            // Otherwise the grade is returned as it is, so the caller can read MensagemErro.
            if (grade.CodigoGradeIntegracao > 0 && string.IsNullOrEmpty(grade.MensagemErro))
            {
                grade = new Metodos.GradeTipo(urlComunicacao, token, grade.CodigoGradeIntegracao).Integrar(grade);
            }

            return grade;
        }

        /// <summary>
        /// Retorna uma lista de grades da plataforma Dooca Commerce
        /// </summary>
        public GradeRetorno RetornaGrades(GradeFiltros gradeFiltros)
        {
            GradeRetorno gradeRetorno = new GradeRetorno();

            // A new header list is built on each call, with the stored token sent as a Bearer
            // credential.
            List<ParameterHeader> parameterHeaders = new List<ParameterHeader>();
            parameterHeaders.Add(new ParameterHeader { Name = "Authorization", Value = "Bearer " + token });

            Dictionary<string, object> parameterQueryString = new Dictionary<string, object>();
            parameterQueryString.Add("limit", gradeFiltros.RegistrosPorPagina);
            // PaginaCorrente is zero-based here while the API page is one-based: PaginaCorrente 0
            // requests page=1, and 2 requests page=3. The returned Pagina keeps the zero-based
            // value.
            parameterQueryString.Add("page", (gradeFiltros.PaginaCorrente + 1));

            try
            {
                AttributeList attributeList = new AttributeList();

                // Sets the process-wide protocol to TLS 1.2 before each request. The assignment
                // replaces any other protocols enabled elsewhere in the process.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                // Sends GET attributes/ with limit and page in the query string and gets the reply
                // body back as a JSON string.
                string retorno = new Comunicacao(urlComunicacao, $"attributes/", "").asParameterHeader(parameterHeaders).GetAsync(parameterQueryString);
                attributeList = JsonHelper.DeserializeObject<AttributeList>(retorno);

                // Each attribute becomes a grade, and the API name is used for both the visible
                // name and the internal name.
                gradeRetorno.ListaGrades = attributeList.data.Select(grade => new GradeIntegrada
                {
                    Cod = grade.id,
                    NomeVisivel = grade.name,
                    Nome = grade.name
                }).ToList();

                // meta.total counts attributes across all pages, not just the size of this page.
                gradeRetorno.TotalGrades = attributeList.meta.total;
                gradeRetorno.Pagina = gradeFiltros.PaginaCorrente;
                gradeRetorno.RegistrosPorPagina = gradeFiltros.RegistrosPorPagina;
            }
            catch (Exception ex)
            {
                // If TrataErro returns, the caller receives gradeRetorno with whatever fields were
                // set before the failure.
                DoocaCommerceHelper.TrataErro(ex);
            }

            return gradeRetorno;
        }
        #endregion GRADE

        #region GRADE TIPO

        /// <summary>
        /// Retorna uma lista de tipos de grade da plataforma Dooca Commerce
        /// </summary>
        public GradeTipoRetorno RetornaGradeTipos(GradeTipoFiltros gradeTipoFiltros)
        {
            GradeTipoRetorno gradeRetorno = new GradeTipoRetorno();

            List<ParameterHeader> parameterHeaders = new List<ParameterHeader>();
            parameterHeaders.Add(new ParameterHeader { Name = "Authorization", Value = "Bearer " + token });

            try
            {
                Model.Attribute attributeList = new Model.Attribute();

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                // Reads the single attribute identified by CodigoGradeIntegracao. No limit or page
                // is sent, so all of its values arrive in one reply.
                string retorno = new Comunicacao(urlComunicacao, $"attributes/{gradeTipoFiltros.CodigoGradeIntegracao}", "").asParameterHeader(parameterHeaders).GetAsync();
                attributeList = JsonHelper.DeserializeObject<Model.Attribute>(retorno);

                // The total is the number of values in this one reply. Pagina and
                // RegistrosPorPagina only echo the filter.
                gradeRetorno.TotalGradesTipo = attributeList.values.Count();
                gradeRetorno.Pagina = gradeTipoFiltros.PaginaCorrente;
                gradeRetorno.RegistrosPorPagina = gradeTipoFiltros.RegistrosPorPagina;

                gradeRetorno.ListaGradesTipos = attributeList.values.Select(variacao => new GradeTipoIntegrada
                {
                    Cod = variacao.id,
                    Nome = variacao.name
                }).ToList();
            }
            catch (Exception ex)
            {
                DoocaCommerceHelper.TrataErro(ex);
            }

            return gradeRetorno;
        }
        #endregion GRADE TIPO

        #region PRODUTO

        /// <summary>
        /// Efetua a integração de um produto na plataforma Dooca Commerce
        /// </summary>
        /// <param name="produto">Produto a ser integrado</param>
        /// <param name="configuracao">Configuração da integração</param>
        /// <returns>Retorna o produto integrado com Id de retorno na plataforma Dooca Commerce</returns>
        public Entidades.Produto IntegrarProduto(Entidades.Produto produto, ECommerceConfiguracao configuracao)
        {
            // The checks run only for a product whose platform id converts to 0, meaning it is not
            // yet on the platform. Products that already have an id skip straight to the
            // integration step.
            if (produto.CodigoProdutoIntegracao.Int() == 0)
            {
                // A product without variants is adjusted by AjustaProduto before it is sent.
                if (produto.Variantes.Count() == 0)
                {
                    DoocaCommerceHelper.AjustaProduto(produto);
                }
                else
                {
                    // A product with variants needs the grade id and every variant's type id
                    // before anything is sent, so a failure here throws before any request is
                    // made.
                    if (produto.CodigoGradeIntegracao == 0)
                        throw new Exception($"Grade {produto.Variantes.First().DescricaoGrade} não integrada! Integre ou associe a grade antes de integrar o produto!");

                    foreach (ProdutoVariante produtoVariante in produto.Variantes)
                    {
                        // The message names the variant as Linha or Linha/Coluna: Linha "P" with
                        // Coluna "Azul" gives "P/Azul", and an empty Coluna gives just "P".
                        if (produtoVariante.CodigoVariacaoIntegracao == 0)
                            throw new Exception($"Grade tipo {(produtoVariante.Linha + (string.IsNullOrEmpty(produtoVariante.Coluna) ? "" : "/" + produtoVariante.Coluna))} não integrada! Integre ou associe a grade tipo antes de integrar o produto!");
                    }
                }
            }

            // Sends the base product. The returned product carries the platform id and any
            // MensagemErro.
            produto = new Metodos.Produto(urlComunicacao, token, configuracao).Integrar(produto);

            // Variants and then images run only after a successful product step, because both need
            // the product id. Each step takes the product returned by the step before it.
            if (produto.CodigoProdutoIntegracao.Int() > 0 && string.IsNullOrEmpty(produto.MensagemErro))
            {
                produto = new Variante(urlComunicacao, token, configuracao, produto.CodigoProdutoIntegracao).Integrar(produto);
                produto = new Imagem(urlComunicacao, token, configuracao, produto.CodigoProdutoIntegracao.Int()).Integrar(produto);
            }

            return produto;
        }

        /// <summary>
        /// Lista produtos da plataforma Dooca Commerce
        /// </summary>
        public ProdutoIntegradoRetorno RetornaProdutos(ProdutoIntegradoFiltros produtoIntegradoFiltros)
        {
            ProdutoIntegradoRetorno produtoIntegradoRetorno = new ProdutoIntegradoRetorno();

            List<ParameterHeader> parameterHeaders = new List<ParameterHeader>();
            parameterHeaders.Add(new ParameterHeader { Name = "Authorization", Value = "Bearer " + token });

            // The SKU filter is rejected before the try block, so this exception reaches the
            // caller directly instead of going through TrataErro.
            if (!string.IsNullOrEmpty(produtoIntegradoFiltros.SKU))
                throw new Exception("Dooca Commerce não permite filtrar os produtos pelo SKU");

            Dictionary<string, object> parameterQueryString = new Dictionary<string, object>();
            // The name filter is sent only when it is filled. limit and page are always sent, with
            // page shifted to one-based as in RetornaGrades.
            if (!string.IsNullOrEmpty(produtoIntegradoFiltros.Nome)) parameterQueryString.Add("name", produtoIntegradoFiltros.Nome);
            parameterQueryString.Add("limit", produtoIntegradoFiltros.RegistrosPorPagina);
            parameterQueryString.Add("page", (produtoIntegradoFiltros.PaginaCorrente + 1));

            try
            {
                ProductList productList = new ProductList();

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                string retorno = new Comunicacao(urlComunicacao, "products/", "").asParameterHeader(parameterHeaders).GetAsync(parameterQueryString);
                productList = JsonHelper.DeserializeObject<ProductList>(retorno);

                // The product-level SKU is left empty, so SKUs come only from variations. A null
                // sku or a null attribute becomes an empty string.
                produtoIntegradoRetorno.ListaProdutosIntegrados = productList.data.Select(prod => new ProdutoIntegrado
                {
                    CodigoProdutoIntegracao = prod.id.ToString(),
                    SKU = "",
                    Produto = prod.name,
                    ListaVariantes = prod.variations.Select(var => new ProdutoVarianteIntegrado
                    {
                        CodigoVarianteIntegracao = var.id.ToString(),
                        SKU = var.sku == null ? "" : var.sku.ToString(),
                        Descricao = var.attribute == null ? "" : var.attribute.name
                    }).ToList()
                }).ToList();

                produtoIntegradoRetorno.TotalProdutos = productList.meta.total;
                produtoIntegradoRetorno.Pagina = produtoIntegradoFiltros.PaginaCorrente;
                produtoIntegradoRetorno.RegistrosPorPagina = produtoIntegradoFiltros.RegistrosPorPagina;
            }
            catch (WebException webEx)
            {
                // For HTTP errors the response body, when there is one, replaces the exception
                // message, so the API's own error text reaches the string overload of TrataErro.
                // The using block disposes the reader and the stream under it.
                var msgErro = webEx.Message;
                if (webEx.Response != null)
                {
                    using (var r = new StreamReader(webEx.Response.GetResponseStream()))
                    {
                        msgErro = r.ReadToEnd();
                    }
                }
                DoocaCommerceHelper.TrataErro(msgErro);
            }
            catch (Exception ex)
            {
                DoocaCommerceHelper.TrataErro(ex);
            }

            return produtoIntegradoRetorno;
        }
        #endregion PRODUTO

        #region PEDIDO

        /// <summary>
        /// Lista pedidos da plataforma Dooca Commerce
        /// </summary>
        public PedidoRetorno RetornaPedidos(PedidoFiltros pedidoFiltros)
        {
            PedidoRetorno pedidoRetorno = new PedidoRetorno();

            List<ParameterHeader> parameterHeaders = new List<ParameterHeader>();
            parameterHeaders.Add(new ParameterHeader { Name = "Authorization", Value = "Bearer " + token });

            Dictionary<string, object> parameterQueryString = new Dictionary<string, object>();

            // Filtro de data
            string filtroData = string.Empty;
            // Builds created_at as yyyy-MM-dd, or as two such dates joined by "--" when both
            // bounds are set. A single bound yields just that one date with no separator.
            if (pedidoFiltros.DataInicial.HasValue)
                filtroData = pedidoFiltros.DataInicial.ToString().Date().ToString("yyyy-MM-dd");

            if (pedidoFiltros.DataFinal.HasValue)
            {
                if (!string.IsNullOrEmpty(filtroData)) filtroData += "--";
                filtroData += pedidoFiltros.DataFinal.ToString().Date().ToString("yyyy-MM-dd");
            }

            // created_at and status are added only when they are non-empty, and the status text is
            // passed through unchanged.
            if (!string.IsNullOrEmpty(filtroData)) parameterQueryString.Add("created_at", filtroData);
            if (!string.IsNullOrEmpty(pedidoFiltros.Status)) parameterQueryString.Add("status", pedidoFiltros.Status);
            parameterQueryString.Add("limit", pedidoFiltros.RegistrosPorPagina);
            parameterQueryString.Add("page", (pedidoFiltros.PaginaCorrente + 1));

            try
            {
                OrderList pedidos = new OrderList();

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                string retorno = new Comunicacao(urlComunicacao, "orders/", "").asParameterHeader(parameterHeaders).GetAsync(parameterQueryString);
                pedidos = JsonHelper.DeserializeObject<OrderList>(retorno);

                // Id and Numero both take the order id. ValorTotal is parsed from the string total
                // with Decimal_SeparadorPonto.
                pedidoRetorno.ListaPedidos = pedidos.data.Select(ped => new Entidades.Pedido
                {
                    Id = ped.id.ToString(),
                    Numero = ped.id.ToString(),
                    CompradorNome = ped.customer.name,
                    CompradorTelefone = ped.customer.phone,
                    DataCriacaoString = ped.created_at.ToString(),
                    Status = ped.status,
                    ValorTotal = ped.total.Decimal_SeparadorPonto()
                }).ToList();

                pedidoRetorno.TotalPedidos = pedidos.meta.total;
                pedidoRetorno.Pagina = pedidoFiltros.PaginaCorrente;
                pedidoRetorno.RegistrosPorPagina = pedidoFiltros.RegistrosPorPagina;
            }
            catch (WebException webEx)
            {
                // Reads the error body the same way as in RetornaProdutos.
                var msgErro = webEx.Message;
                if (webEx.Response != null)
                {
                    using (var r = new StreamReader(webEx.Response.GetResponseStream()))
                    {
                        msgErro = r.ReadToEnd();
                    }
                }
                DoocaCommerceHelper.TrataErro(msgErro);
            }
            catch (Exception ex)
            {
                DoocaCommerceHelper.TrataErro(ex);
            }

            return pedidoRetorno;
        }

        /// <summary>
        /// Lista um pedido da plataforma Dooca Commerce
        /// </summary>
        public Entidades.Pedido RetornaPedido(PedidoFiltros filtros)
        {
            // Stays an empty Pedido if the request or the mapping fails and TrataErro returns.
            Jalritor.Integracoes.ECommerces.Entidades.Pedido pedidoRetorno = new Entidades.Pedido();

            List<ParameterHeader> parameterHeaders = new List<ParameterHeader>();
            parameterHeaders.Add(new ParameterHeader { Name = "Authorization", Value = "Bearer " + token });

            try
            {
                Order pedido = new Order();

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
                // Sends GET orders/{CodigoPedido}, which returns one order with its address,
                // customer, payment, shipping and items.
                string retorno = new Comunicacao(urlComunicacao, $"orders/{filtros.CodigoPedido}", "").asParameterHeader(parameterHeaders).GetAsync();
                pedido = JsonHelper.DeserializeObject<Order>(retorno);

                // The customer's phone goes into the address here, while CompradorTelefone on the
                // order is set to empty further down.
                Endereco endereco = new Endereco
                {
                    Id = pedido.address.id,
                    Logradouro = pedido.address.street,
                    Numero = pedido.address.number,
                    Complemento = pedido.address.detail != null ? pedido.address.detail.ToString() : "",
                    Bairro = pedido.address.district,
                    Cidade = pedido.address.city,
                    CEP = pedido.address.zipcode,
                    Telefone = pedido.customer.phone,
                    Estado = pedido.address.state
                };

                // Entity "company" gives Juridica, with the digits of cgc in CNPJ. Any other
                // entity gives Fisica, but CPF is filled only for "individual", so any other value
                // leaves both documents empty.
                Entidades.Comprador comprador = new Entidades.Comprador
                {
                    Nome = pedido.customer.name,
                    TipoPessoa = (pedido.customer.entity == "company" ? Jalritor.Integracoes.ECommerces.Entidades.TipoPessoa.Juridica : Jalritor.Integracoes.ECommerces.Entidades.TipoPessoa.Fisica),
                    CPF = (pedido.customer.entity == "individual" ? pedido.customer.cgc.SomenteNumeros() : ""),
                    CNPJ = (pedido.customer.entity == "company" ? pedido.customer.cgc.SomenteNumeros() : ""),
                    Email = pedido.customer.email,
                    DataNascimento = pedido.customer.birthday.DateNull()
                };
                if (endereco != null)
                    comprador.EnderecoDefault = endereco;

                // Each item is keyed by variation_id when it is positive, else by product_id, and
                // ProdutoVariante records which one was used. For example, variation_id 0 with
                // product_id 15 yields CodigoIntegracao "15" and ProdutoVariante false.
                List<PedidoItem> listaPedidoItens = pedido.items.Select(item => new PedidoItem
                {
                    Nome = item.name,
                    CodigoIntegracao = item.variation_id.Int() > 0 ? item.variation_id.ToString() : item.product_id.ToString(),
                    Quantidade = item.quantity.ToString().Decimal_SeparadorPonto(),
                    Preco = item.price.Decimal_SeparadorPonto(),
                    ProdutoVariante = item.variation_id.Int() > 0
                }).ToList();

                // With no shipping object the order gets SemFrete and zero freight; a shipping
                // price above zero gives Pago, and a price of zero gives Gratis. Status is matched
                // by substring, so any status containing "archived" is Arquivado and any
                // containing "canceled" is Cancelado; all others are Ativo and Retomado. A null
                // note or card_brand becomes an empty string.
                pedidoRetorno = new Jalritor.Integracoes.ECommerces.Entidades.Pedido()
                {
                    Id = pedido.id.ToString(),
                    Numero = pedido.id.ToString(),
                    DataCriacao = pedido.created_at.Date(),
                    CompradorNome = pedido.customer.name,
                    CompradorTelefone = "",
                    ValorFrete = (pedido.shipping == null ? decimal.Zero : pedido.shipping.price.Decimal_SeparadorPonto()),
                    TipoFrete = (pedido.shipping == null ? Jalritor.Integracoes.ECommerces.Entidades.TipoFrete.SemFrete :
                                    (pedido.shipping.price.Decimal_SeparadorPonto() > decimal.Zero ? Jalritor.Integracoes.ECommerces.Entidades.TipoFrete.Pago : Jalritor.Integracoes.ECommerces.Entidades.TipoFrete.Gratis)),
                    ValorDescontos = pedido.discount.Decimal_SeparadorPonto(),
                    ValorTotal = pedido.total.Decimal_SeparadorPonto(),
                    Status = pedido.status,
                    TipoStatus = (pedido.status.Contains("archived") ? Jalritor.Integracoes.ECommerces.Entidades.TipoStatus.Arquivado : Jalritor.Integracoes.ECommerces.Entidades.TipoStatus.Ativo),
                    Situacao = (pedido.status.Contains("canceled") ? Jalritor.Integracoes.ECommerces.Entidades.TipoSituacao.Cancelado : Jalritor.Integracoes.ECommerces.Entidades.TipoSituacao.Retomado),
                    Comprador = comprador,
                    ListaPedidoItens = listaPedidoItens,
                    EntregarPara = pedido.address.receiver,
                    FormaDeEnvio = (pedido.shipping == null ? "" : pedido.shipping.name),
                    FormaDePagamento = pedido.payment.name,
                    MeioDePagamento = pedido.payment.method,
                    BandeiraCartao = (pedido.payment.card_brand == null ? string.Empty : pedido.payment.card_brand.ToString()),
                    Observacoes = (pedido.note == null ? string.Empty : pedido.note.ToString())
                };
            }
            catch (WebException webEx)
            {

                var msgErro = webEx.Message;
                if (webEx.Response != null)
                {
                    using (var r = new StreamReader(webEx.Response.GetResponseStream()))
                    {
                        msgErro = r.ReadToEnd();
                    }
                }
                DoocaCommerceHelper.TrataErro(msgErro);
            }
            catch (Exception ex)
            {
                DoocaCommerceHelper.TrataErro(ex);
            }

            return pedidoRetorno;
        }
        #endregion PEDIDO

    }
}
