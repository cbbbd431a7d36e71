/*
 * Adapts a MagaZord store's REST API to the integration's shared product, order and category
 * entities. The constructor keeps the base URL and builds a Basic credential from token and senha.
 * Each read method attaches that credential as an Authorization header, forces TLS 1.2, issues GET
 * calls through Comunicacao and maps the deserialized JSON models into ProdutoIntegradoRetorno,
 * PedidoRetorno or Pedido. Product writes and category lookups are delegated to the Metodos
 * classes, which receive the same URL and credential. In every read method, a WebException is
 * resolved to the server's response body when there is one, and that text, or any other exception,
 * is handed to MagaZordHelper.TrataErro.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.MagaZord.Metodos;
using Jalritor.Integracoes.ECommerces.MagaZord.Model;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;

namespace Jalritor.Integracoes.ECommerces.MagaZord
{
    class MagaZord
    {
        #region Construtor
        /// <summary>
        /// Base address that every Comunicacao request and every Metodos helper is built on; it is
        /// set once in the constructor.
        /// </summary>
        private string urlComunicacao;

        /// <summary>
        /// Holds the already encoded credential, not the raw token: it is sent as "Basic {token}"
        /// and passed unchanged to the Metodos helpers.
        /// </summary>
        public string token { get; private set; }

        public MagaZord(string urlComunicacao, string token, string senha)
        {
            this.urlComunicacao = urlComunicacao;

            // Basic authentication form: the UTF-8 bytes of token, a colon and senha,
            // Base64-encoded; for example token "abc" and senha "xyz" give "YWJjOnh5eg==".
            this.token = Convert.ToBase64String(Encoding.UTF8.GetBytes(token + ":" + senha));
        }

        #endregion

        #region Produtos

        /// <summary>
        /// Looks up a single parent product by SKU with two GETs, one for the product and one for
        /// its derivacao list, and returns it as the only entry of the result.
        /// </summary>
        public ProdutoIntegradoRetorno RetornaProdutos(ProdutoIntegradoFiltros produtoIntegradoFiltros)
        {

            // The SKU is the path segment of both requests, so an empty one is refused before any
            // call.
            if (string.IsNullOrEmpty(produtoIntegradoFiltros.SKU))
                throw new Exception("Para pesquisar os produtos na sua loja MagaZord é obrigatório informar o SKU do produto pai");

            // A non-empty Nome makes the call fail before any request, instead of being silently
            // ignored.
            if (!string.IsNullOrEmpty(produtoIntegradoFiltros.Nome))
                throw new Exception("Sua loja MagaZord não permite filtrar pelo nome.");

            ProdutoIntegradoRetorno produtoIntegradoRetorno = new ProdutoIntegradoRetorno();

            #region Header

            var headers = new List<ParameterHeader>();
            // The same Authorization header is built this way in each read method from the encoded
            // token.
            headers.Add(new ParameterHeader
            {
                Name = "Authorization",
                Value = $"Basic {token}"
            });

            #endregion

            try
            {
                // Sets the protocol on the process-wide ServicePointManager, so it applies to
                // later connections in the whole process, not only to this call.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                ProductList productList = new ProductList();
                var resultado = new Comunicacao(urlComunicacao, "/api/v2/site/produto/" + produtoIntegradoFiltros.SKU, "")
                    .asParameterHeader(headers)
                    .GetAsync();
                // The response body is deserialized directly; its data property holds the product.
                productList = JsonHelper.DeserializeObject<ProductList>(resultado);

                ProductVariantList productVariantList = new ProductVariantList();
                var resultado2 = new Comunicacao(urlComunicacao, "/api/v2/site/produto/" + produtoIntegradoFiltros.SKU + "/derivacao", "")
                    .asParameterHeader(headers)
                    .GetAsync();
                // Here data is the list of variants of the same SKU.
                productVariantList = JsonHelper.DeserializeObject<ProductVariantList>(resultado2);

                // SKU fields are left empty on the product and on its variants; the MagaZord
                // codigo values go into the integration codes instead. Categories are joined with
                // commas, so [3, 7] becomes "3,7", and an empty list gives an empty string.
                produtoIntegradoRetorno.ListaProdutosIntegrados.Add(new ProdutoIntegrado
                {
                    CodigoProdutoIntegracao = productList.data.codigo,
                    SKU = string.Empty,
                    Produto = productList.data.nome,
                    CodigoCategoriasIntegracao = string.Join(",", productList.data.categorias),
                    ListaVariantes = productVariantList.data.Select(var => new ProdutoVarianteIntegrado
                    {
                        CodigoVarianteIntegracao = var.codigo,
                        SKU = string.Empty,
                        Descricao = var.nome
                    }).ToList()
                });

                // Only one product is looked up per SKU, so the total is fixed at 1 and the paging
                // values are echoed back from the filter unchanged.
                produtoIntegradoRetorno.TotalProdutos = 1;
                produtoIntegradoRetorno.Pagina = produtoIntegradoFiltros.PaginaCorrente;
                produtoIntegradoRetorno.RegistrosPorPagina = produtoIntegradoFiltros.RegistrosPorPagina;
            }
            catch (WebException ex)
            {
                // Starts with the exception text and replaces it with the server's body when a
                // response came back, since that body carries the API's own message.
                var message = ex.Message;
                if (ex.Response != null)
                {
                    using (var reader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        message = reader.ReadToEnd();
                    }
                }
                // A not-found body is matched case-insensitively and turned into a readable
                // message; other failures go to TrataErro, and if that returns, the still empty
                // result is returned.
                if (message.ToLower().Contains("resource not found"))
                    throw new Exception("Produto não encontrado");
                MagaZordHelper.TrataErro(message);
            }
            catch (Exception ex)
            {
                // Applies the same not-found mapping to any other exception raised in the try
                // block.
                if (ex.Message.ToLower().Contains("resource not found"))
                    throw new Exception("Produto não encontrado");
                MagaZordHelper.TrataErro(ex);
            }

            return produtoIntegradoRetorno;
        }

        /// <summary>
        /// Sends a product to the store in a fixed order: a local adjustment, then product data,
        /// images, variants, and finally price and stock. Later steps depend on the
        /// CodigoProdutoIntegracao and MensagemErro values set by earlier ones.
        /// </summary>
        public Entidades.Produto IntegrarProduto(Entidades.Produto produto, ECommerceConfiguracao configuracao)
        {
            // Runs first, so every following step sees the adjusted product.
            MagaZordHelper.AjustaProduto(produto);

            // When registration data is not to be updated, the product, media and variant calls
            // are skipped, and only price and stock may be sent.
            if (configuracao.NaoAtualizarDadosCadastrais == false)
            {
                // Integrar returns the product used from here on, which may carry the store code
                // or an error message.
                produto = new Metodos.Produto(urlComunicacao, token, configuracao).Integrar(produto);

                // When the product is marked for deletion, all its images are marked too, so the
                // media step below handles them as deletions.
                if (produto.Excluir)
                    produto.Imagens.ForEach(x => x.Excluir = true);

                // Uses the code just obtained, so it must run after the product step.
                new Metodos.Midia(urlComunicacao, token, produto.CodigoProdutoIntegracao).Integrar(produto);

                if (!string.IsNullOrEmpty(produto.CodigoProdutoIntegracao) && string.IsNullOrEmpty(produto.MensagemErro))
                {
                    // Variants are sent only when the product has a store code and its step
                    // reported no error.
                    produto = new Metodos.Variante(urlComunicacao, token, produto.CodigoProdutoIntegracao).Integrar(produto);
                }
                else if (string.IsNullOrEmpty(produto.CodigoProdutoIntegracao) && !produto.MensagemErro.ToUpper().Equals("EXCLUIR"))
                {
                    // Without a store code the variants are dropped, so the loop below sends no
                    // price or stock; an "EXCLUIR" message, in any letter case, keeps them.
                    produto.Variantes = new List<ProdutoVariante>();
                }                
            }

            // Price and stock are sent only for variants that have a store code and no error, and
            // only when the matching configuration flag is on. Preco and Estoque receive the whole
            // product, once for each such variant.
            foreach (var variante in produto.Variantes)
            {
                if (!string.IsNullOrEmpty(variante.CodigoVarianteIntegracao) && string.IsNullOrEmpty(variante.MensagemErro))
                {
                    if (configuracao.EnviarPrecoProduto)
                    {
                        new Metodos.Preco(urlComunicacao, token).Integrar(produto);
                    }

                    if (configuracao.EnviarEstoqueProduto)
                    {
                        new Metodos.Estoque(urlComunicacao, token).Integrar(produto);
                    }
                }
            }

            return produto;
        }
        #endregion

        #region Pedidos

        /// <summary>
        /// Reads one page of orders, filtered by date range and status, into summary Pedido
        /// entries; items and buyer details come from RetornaPedido.
        /// </summary>
        public PedidoRetorno RetornaPedidos(PedidoFiltros pedidoFiltros)
        {
            // A page size of zero is refused before any request, as the message says all orders
            // cannot be listed at once.
            if (pedidoFiltros.RegistrosPorPagina == 0)
                throw new Exception("Sua loja MagaZord não permite consultar todos os pedidos");

            PedidoRetorno pedidoRetorno = new PedidoRetorno();

            #region Header

            var headers = new List<ParameterHeader>();
            headers.Add(new ParameterHeader
            {
                Name = "Authorization",
                Value = $"Basic {token}"
            });

            #endregion

            #region QueryString

            var queryStrings = new Dictionary<string, object>();
            // Only the day part is sent, in yyyy-MM-dd form, after the nullable value goes through
            // its string form and ConversorHelper.Date.
            if (pedidoFiltros.DataInicial.HasValue)
                queryStrings.Add("dataHora[gte]", ConversorHelper.Date(pedidoFiltros.DataInicial.ToString()).ToString("yyyy-MM-dd"));
            if (pedidoFiltros.DataFinal.HasValue)
                queryStrings.Add("dataHora[lte]", ConversorHelper.Date(pedidoFiltros.DataFinal.ToString()).ToString("yyyy-MM-dd"));
            if (!string.IsNullOrEmpty(pedidoFiltros.Status))
                queryStrings.Add("situacao", pedidoFiltros.Status);
            queryStrings.Add("limit", pedidoFiltros.RegistrosPorPagina);
            // The page number is shifted by one: PaginaCorrente 0 requests page=1 and 2 requests
            // page=3, while the returned Pagina keeps the unshifted value.
            queryStrings.Add("page", pedidoFiltros.PaginaCorrente + 1);

            #endregion

            try
            {
                OrderList orderList = new OrderList();

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                var resultado = new Comunicacao(urlComunicacao, "/api/v2/site/pedido", "")
                    .asParameterHeader(headers)
                    .GetAsync(queryStrings);
                orderList = JsonHelper.DeserializeObject<OrderList>(resultado);

                // Only summary fields are mapped: codigo becomes Id and the numeric id becomes
                // Numero. The phone is left empty, and the total is parsed with a point as decimal
                // separator.
                pedidoRetorno.ListaPedidos = orderList.data.items.Select(ped => new Pedido
                {
                    Id = ped.codigo,
                    Numero = ped.id.ToString(),
                    CompradorNome = ped.pessoaNome,
                    CompradorTelefone = "",
                    DataCriacaoString = ped.dataHora,
                    Status = ped.pedidoSituacaoDescricao,
                    ValorTotal = ConversorHelper.Decimal_SeparadorPonto(ped.valorTotal),

                }).ToList();

                // total is the server's count across all pages, not the size of this page.
                pedidoRetorno.TotalPedidos = orderList.data.total;
                pedidoRetorno.Pagina = pedidoFiltros.PaginaCorrente;
                pedidoRetorno.RegistrosPorPagina = pedidoFiltros.RegistrosPorPagina;
            }
            catch (WebException ex)
            {
                var message = ex.Message;
                if (ex.Response != null)
                {
                    using (var reader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        message = reader.ReadToEnd();
                    }
                }

                // Same handling as in RetornaProdutos but without the not-found mapping; if
                // TrataErro returns, an empty PedidoRetorno comes back.
                MagaZordHelper.TrataErro(message);
            }
            catch (Exception ex)
            {
                MagaZordHelper.TrataErro(ex);
            }

            return pedidoRetorno;
        }

        /// <summary>
        /// Builds one full order from two GETs: first the order by CodigoPedido, then the buyer by
        /// that order's pessoaId, with listaContatos=1 in the query. The second call depends on the
        /// first one's result.
        /// </summary>
        public Pedido RetornaPedido(PedidoFiltros filtros)
        {
            Pedido pedido = new Pedido();

            #region Header

            var headers = new List<ParameterHeader>();
            headers.Add(new ParameterHeader
            {
                Name = "Authorization",
                Value = $"Basic {token}"
            });

            #endregion

            try
            {
                Order order = new Order();
                Customer customer = new Customer();

                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

                var resultado = new Comunicacao(urlComunicacao, "/api/v2/site/pedido/" + filtros.CodigoPedido, "")
                    .asParameterHeader(headers)
                    .GetAsync();
                order = JsonHelper.DeserializeObject<Order>(resultado);

                var queryStrings = new Dictionary<string, object>();
                queryStrings.Add("listaContatos", 1);
                var resultado2 = new Comunicacao(urlComunicacao, "/api/v2/site/pessoa/" + order.data.pessoaId.ToString(), "")
                    .asParameterHeader(headers)
                    .GetAsync(queryStrings);
                customer = JsonHelper.DeserializeObject<Customer>(resultado2);

                // Delivery and billing addresses are built from the same order fields. CEP arrives
                // as a number, so its leading zeros are restored: 1310100 becomes "01310100". All
                // contact values are joined with ";", or left empty when there are none, and a
                // null complemento becomes empty.
                Endereco enderecoDestino = new Endereco
                {
                    Id = 0,
                    Logradouro = order.data.logradouro,
                    Numero = order.data.numero,
                    Complemento = order.data.complemento != null ? order.data.complemento : "",
                    Bairro = order.data.bairro,
                    Cidade = order.data.cidadeNome,
                    CEP = order.data.cep.ToString().PadLeft(8, '0'),
                    Telefone =  customer.data.PessoaContato.Count > 0 ? string.Join(";", customer.data.PessoaContato.Select(x => x.Contato)) : "",
                    Estado = order.data.estadoSigla
                };

                Endereco enderecoCobranca = new Endereco
                {
                    Id = 0,
                    Logradouro = order.data.logradouro,
                    Numero = order.data.numero,
                    Complemento = order.data.complemento != null ? order.data.complemento : "",
                    Bairro = order.data.bairro,
                    Cidade = order.data.cidadeNome,
                    CEP = order.data.cep.ToString().PadLeft(8, '0'),
                    Telefone = customer.data.PessoaContato.Count > 0 ? string.Join(";", customer.data.PessoaContato.Select(x => x.Contato)) : "",
                    Estado = order.data.estadoSigla
                };

                // tipo 2 gives Juridica with only CNPJ filled, tipo 1 gives Fisica with only CPF
                // filled, and any other tipo yields Fisica with both left empty; the document
                // keeps only its digits.
                Comprador comprador = new Comprador
                {
                    Nome = customer.data.nome,
                    TipoPessoa = customer.data.tipo == 2 ? TipoPessoa.Juridica : TipoPessoa.Fisica,
                    CPF = customer.data.tipo == 1 ? TextoHelper.SomenteNumeros(customer.data.cpfCnpj) : "",
                    CNPJ = customer.data.tipo == 2 ? TextoHelper.SomenteNumeros(customer.data.cpfCnpj) : "",
                    Email = customer.data.email
                };

                if (enderecoDestino != null)
                    comprador.EnderecoDefault = enderecoDestino;

                if (enderecoCobranca != null)
                    comprador.EnderecoPagamento = enderecoCobranca;
                // Items are stored per tracking entry, so they are flattened into one list, and
                // carrier names are joined one per line into FormaDeEnvio; two entries from
                // carriers A and B give "A", a newline, "B", plus the items of both.
                var itens = new List<OrderItem>();
                var rastreio = string.Empty;
                foreach (var arr in order.data.arrayPedidoRastreio)
                {
                    itens.AddRange(arr.pedidoItem);
                    if (!string.IsNullOrEmpty(rastreio))
                        rastreio += Environment.NewLine;
                    rastreio += arr.transportadoraNome;
                }
                // Each item is flagged as ProdutoVariante and keyed by its produtoDerivacaoCodigo.
                var pedidoItem = itens.Select(item => new PedidoItem()
                {
                    Nome = item.descricao,
                    CodigoIntegracao = item.produtoDerivacaoCodigo,
                    Quantidade = item.quantidade,
                    Preco = item.valorUnitario,
                    ProdutoVariante = true,
                }).ToList();

                // A null valorFrete means a freight of 0 with SemValorFrete; otherwise the string
                // is parsed with a point separator. TipoStatus is always Aberto here, and only
                // pedidoSituacaoTipo 3 makes the order Ativo.
                pedido = new Pedido()
                {
                    Id = order.data.codigo,
                    Numero = order.data.id.ToString(),
                    DataCriacao = ConversorHelper.Date(order.data.dataHora),
                    CompradorNome = comprador.Nome,
                    CompradorTelefone = "",
                    ValorFrete = order.data.valorFrete == null ? 0 : ConversorHelper.Decimal_SeparadorPonto(order.data.valorFrete),
                    TipoFrete = (order.data.valorFrete == null ? TipoFrete.SemValorFrete : TipoFrete.ValorFrete),
                    ValorDescontos = ConversorHelper.Decimal_SeparadorPonto(order.data.valorDesconto),
                    ValorTotal = ConversorHelper.Decimal_SeparadorPonto(order.data.valorTotal),
                    Status = order.data.pedidoSituacaoDescricao,
                    TipoStatus = TipoStatus.Aberto,
                    Situacao = order.data.pedidoSituacaoTipo == 3 ? TipoSituacao.Ativo : TipoSituacao.Inativo,
                    Comprador = comprador,
                    ListaPedidoItens = pedidoItem,
                    EntregarPara = order.data.nomeDestinatario,
                    FormaDeEnvio = rastreio,
                    FormaDePagamento = $"{order.data.formaPagamentoNome} {order.data.condicaoPagamentoNome}",
                    MeioDePagamento = "",
                    BandeiraCartao = "",
                    Observacoes = "",
                };
            }
            catch (WebException ex)
            {
                var message = ex.Message;
                if (ex.Response != null)
                {
                    using (var reader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        message = reader.ReadToEnd();
                    }
                }
                // If TrataErro returns, the empty Pedido created at the start is returned.
                MagaZordHelper.TrataErro(message);
            }
            catch (Exception ex)
            {
                MagaZordHelper.TrataErro(ex);
            }

            return pedido;
        }

        #endregion

        #region Categorias

        public string RetornaCategoriaCaminhoRaiz(string categoria)
        {
            // The category id arrives as text and is converted with ConversorHelper.Int before the
            // lookup in Metodos.Categoria.
            return new Metodos.Categoria(urlComunicacao,token).RetornaCategoriaCaminhoRaiz(ConversorHelper.Int(categoria));
        }

        public List<Entidades.Categoria> RetornaCategorias(string categoria)
        {
            // A null, empty or whitespace argument is passed on as a null id instead of being
            // converted.
            var idCategoria = !string.IsNullOrWhiteSpace(categoria) ?
                (int?)ConversorHelper.Int(categoria) : null;
            return new Metodos.Categoria(urlComunicacao, token).RetornaCategorias(idCategoria);
        }
        #endregion
    }
}
